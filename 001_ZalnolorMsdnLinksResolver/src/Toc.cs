using System.Xml.Serialization;

namespace Zalnolor.MsdnLinksResolver
{
    /// <summary>
    /// The 'Mtps.Toc' document, and each node in it: a node that has a subtree names the TOC to
    /// request next by its id, locale and version.
    /// </summary>
    [XmlRoot("toc", Namespace = "urn:mtpg-com:mtps/2004/1/toc")]
    public class Toc
    {
        /// <summary>
        /// Null when the node has no child nodes.
        /// </summary>
        [XmlElement("node", Namespace = "urn:mtpg-com:mtps/2004/1/toc")]
        public Toc[] Children;
        [XmlAttribute]
        public string SubTree;
        [XmlAttribute]
        public string SubTreeLocale;
        [XmlAttribute]
        public string SubTreeVersion;
    }
}
