/*
 * Holds one link record read from the MSDN syndication XML: an asset id plus content id, content
 * guid and content alias, each kept in a plain backing field. hasCorrectAlias reduces the asset id
 * to its bare name and tests it against the alias.
 */
using System.Xml.Serialization;

namespace Zalnolor.MsdnLinksResolver
{
    [XmlRoot("link", Namespace = "urn:msdn-com:public-content-syndication")]
    public class Link
    {
        private string m_assetid;
        private string m_contentid;
        private string m_contentguid;
        private string m_contentalias;
        /// <summary>
        /// The asset id is in the syndication namespace while the three content fields below are in
        /// the mtps key namespace; an element only binds here when both its name and its namespace
        /// match.
        /// </summary>
        [XmlElement("assetId", Namespace = "urn:msdn-com:public-content-syndication")]
        public string assetid
        {
            get { return m_assetid; }
            set { m_assetid = value; }
        }
        [XmlElement("contentId", Namespace = "urn:mtpg-com:mtps/2004/1/key")]
        public string contentid
        {
            get { return m_contentid; }
            set { m_contentid = value; }
        }
        [XmlElement("contentGuid", Namespace = "urn:mtpg-com:mtps/2004/1/key")]
        public string contentguid
        {
            get { return m_contentguid; }
            set { m_contentguid = value; }
        }
        [XmlElement("contentAlias", Namespace = "urn:mtpg-com:mtps/2004/1/key")]
        public string contentalias
        {
            get { return m_contentalias; }
            set { m_contentalias = value; }
        }

        public bool hasCorrectAlias()
        {
            if (!string.IsNullOrEmpty(contentalias))
            {
                // assetid can be in form "namespace:apiname" or "namespace:apiname(1,2)"
                // the apiname is send as a contentalias of the topic wich represents the assetid topic
                // so the check is if the assetid and contentalias are equal
                int pos;
                // Requires assetid to be set whenever an alias is present. Worked example:
                // "m:system.string.format(system.string)" loses everything up to the first ':' and
                // then everything from '(' on, leaving "system.string.format", which must equal
                // the alias exactly, case included.
                string tmp = assetid;
                pos = tmp.IndexOf(":");
                if (pos >= 0)
                    tmp = tmp.Substring(pos + 1);
                pos = tmp.IndexOf("(");
                if (pos >= 0)
                    tmp = tmp.Substring(0, pos);
                return (contentalias == tmp);
            }
            else
                return false;
        }
    }
}
