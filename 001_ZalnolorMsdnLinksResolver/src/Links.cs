/*
 * Gathers the repeated link elements of an MSDN links document into one array so XmlSerializer can
 * read them together.
 */
using System.Xml.Serialization;

namespace Zalnolor.MsdnLinksResolver
{
    [XmlRoot("links", Namespace = "urn:msdn-com:public-content-syndication")]
    public class Links
    {
        [XmlElement("link", Namespace = "urn:msdn-com:public-content-syndication")]
        public Link[] links;
    }
}
