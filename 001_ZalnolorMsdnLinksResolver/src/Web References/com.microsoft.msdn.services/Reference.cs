/*
 * Client types for the MTPS content service, using SOAP 1.1 document/literal calls. Each
 * ContentService call sends appIdValue as the appId header. Invoke serializes the request object
 * as the body element and returns the deserialized response. GetContent asks, by content id,
 * locale and version, for a list of documents, each given by type and selector. Its answer holds
 * primary documents (one element each) and common documents (an array of elements each), each
 * tagged with its format. GetNavigationPaths takes a root key and a target key and returns the
 * paths of nodes between them.
 */
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace Zalnolor.MsdnLinksResolver.com.microsoft.msdn.services
{
    /// <summary>
    /// SOAP 1.1 client of the MTPS content web service; its address is the application setting
    /// read in the constructor.
    /// </summary>
    [WebServiceBinding(Name = "ContentServiceBinding", Namespace = "urn:msdn-com:public-content-syndication")]
    public class ContentService : SoapHttpClientProtocol
    {
        /// <summary>
        /// Sent as the appId SOAP header with every request.
        /// </summary>
        public appId appIdValue;

        /// <summary>
        /// Url is read from the setting only here, so a changed setting reaches only clients
        /// created after the change.
        /// </summary>
        public ContentService()
        {
            Url = My.MySettings.Default.Zalnolor_MsdnLinksResolver_com_microsoft_msdn_services_ContentService;
        }

        /// <summary>
        /// With Bare parameter style the request object itself becomes the only child of the SOAP
        /// Body, with no wrapper element named after the method.
        /// </summary>
        [SoapHeader("appIdValue")]
        [SoapDocumentMethod("urn:msdn-com:public-content-syndication/GetContent", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("getContentResponse", Namespace = "urn:msdn-com:public-content-syndication")]
        public getContentResponse GetContent([XmlElement(Namespace = "urn:msdn-com:public-content-syndication")] getContentRequest getContentRequest)
        {
            // Invoke returns an object array of results, and the single response is its first
            // element.
            return (getContentResponse)Invoke("GetContent", new object[] { getContentRequest })[0];
        }

        [SoapHeader("appIdValue")]
        [SoapDocumentMethod("urn:msdn-com:public-content-syndication/GetNavigationPaths", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("getNavigationPathsResponse", Namespace = "urn:msdn-com:public-content-syndication")]
        public getNavigationPathsResponse GetNavigationPaths([XmlElement(Namespace = "urn:msdn-com:public-content-syndication")] getNavigationPathsRequest getNavigationPathsRequest)
        {
            return (getNavigationPathsResponse)Invoke("GetNavigationPaths", new object[] { getNavigationPathsRequest })[0];
        }
    }

    /// <summary>
    /// As a SoapHeader subclass this is written into the SOAP Header, not the Body.
    /// </summary>
    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    [XmlRoot(Namespace = "urn:msdn-com:public-content-syndication", IsNullable = false)]
    public class appId : SoapHeader
    {
        public string value;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class getContentRequest
    {
        public string contentIdentifier;
        public string locale;
        public string version;
        /// <summary>
        /// Each entry asks for one document, given by type and selector, for example primary with
        /// the selector Mtps.Toc.
        /// </summary>
        public requestedDocument[] requestedDocuments;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class requestedDocument
    {
        /// <summary>
        /// Serialized by enum name, so the element text is "primary" or "common".
        /// </summary>
        public documentTypes type;
        public string selector;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public enum documentTypes
    {
        primary,
        common
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class getContentResponse
    {
        public string contentId;
        public string locale;
        public string version;
        public primary[] primaryDocuments;
        public common[] commonDocuments;
    }

    /// <summary>
    /// A primary document: one element of the named format.
    /// </summary>
    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class primary
    {
        public string primaryFormat;
        /// <summary>
        /// XmlAnyElement takes the one child element not mapped to a field, such as a toc element
        /// that can then be deserialized into Toc.
        /// </summary>
        [XmlAnyElement]
        public XmlElement Any;
    }

    /// <summary>
    /// A common document: the elements of the named format.
    /// </summary>
    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class common
    {
        public string commonFormat;
        /// <summary>
        /// As an array, XmlAnyElement collects every unmapped child element, so a common document
        /// can carry several.
        /// </summary>
        [XmlAnyElement]
        public XmlElement[] Any;
    }

    /// <summary>
    /// Names one node of the content tree by content id, locale and version.
    /// </summary>
    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class navigationKey
    {
        public string contentId;
        public string locale;
        public string version;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class getNavigationPathsRequest
    {
        public navigationKey root;
        public navigationKey target;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class getNavigationPathsResponse
    {
        public navigationPath[] navigationPaths;
    }

    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class navigationPath
    {
        public navigationPathNode[] navigationPathNodes;
    }

    /// <summary>
    /// One step of a navigation path: the TOC node and the content it shows.
    /// </summary>
    [XmlType(Namespace = "urn:msdn-com:public-content-syndication")]
    public class navigationPathNode
    {
        /// <summary>
        /// The TOC node of this step and the content node it shows, each given by its own key.
        /// </summary>
        public navigationKey navigationNodeKey;
        public navigationKey contentNodeKey;
    }
}
