/*
 * Wraps the MSDN content web service proxy to fetch tables of contents and link lists, and to find
 * navigation keys. The proxy is created lazily on first use, while the two XmlSerializers are
 * built once in the constructor and reused for each response. GetToc asks for two documents for
 * one content id and turns the returned XML elements into Toc and Links objects packed in a
 * TocInfo. getClassLibraryRootNavigationKey calls GetNavigationPath, which calls
 * GetNavigationKeyFromId, to find the key where traversal begins. Each of the three service calls
 * turns a SoapException into an MtpsClientException through MapSoapException.
 */
using System;
using System.Xml.Serialization;
using System.Xml;
using System.Web.Services.Protocols;

namespace Zalnolor.MsdnLinksResolver
{
    class MtpsServiceHelper
    {
        /// <summary>
        /// Stays null until the proxy property is first read, so no service object exists before
        /// the first request.
        /// </summary>
        private com.microsoft.msdn.services.ContentService m_proxy;
        private XmlSerializer m_TocSerializer;
        private XmlSerializer m_LinksSerializer;

        private com.microsoft.msdn.services.ContentService proxy
        {
            get
            {
                // Lazy creation: the app id is attached once here and then goes out with every
                // request made through this proxy.
                if (m_proxy == null)
                {
                    m_proxy = new com.microsoft.msdn.services.ContentService();
                    m_proxy.appIdValue = new com.microsoft.msdn.services.appId();
                    m_proxy.appIdValue.value = "YOUR_APP_ID";	// this value will be sent to MSDN web service when resolving links
                }
                return m_proxy;
            }
        }
        private XmlSerializer TocSerializer
        {
            get
            {
                return m_TocSerializer;
            }
        }
        private XmlSerializer LinksSerializer
        {
            get
            {
                return m_LinksSerializer;
            }
        }

        public MtpsServiceHelper()
        {
            m_proxy = null;
            // Built once here so that every GetToc call, including the many made during recursive
            // traversal, reuses the same two serializers rather than making new ones per response.
            m_TocSerializer = new XmlSerializer(typeof(Toc));
            m_LinksSerializer = new XmlSerializer(typeof(Links));
        }

        /// <summary>
        /// Sends locale and version exactly as given, so a child subtree is fetched with whatever
        /// locale and version its parent TOC entry reported.
        /// </summary>
        public TocInfo GetToc(string id, string locale, string version)
        {
            var req = new com.microsoft.msdn.services.getContentRequest();
            req.contentIdentifier = id;
            req.locale = locale;
            req.version = version;
            // Prepare a Toc format.
            // The Toc is in the 'Mtps.Toc' document.
            // Prepare a links format.
            // The links are in the 'Mtps.Links' document.
            com.microsoft.msdn.services.requestedDocument[] reqDocs;
            // The Toc is asked for as a primary document and the Links as a common document; the
            // lookups below search those two separate lists by the same selector names, so each
            // type and selector must stay paired. The array order does not matter, since lookup is
            // by name.
            reqDocs = new com.microsoft.msdn.services.requestedDocument[2];
            reqDocs[1] = new com.microsoft.msdn.services.requestedDocument();
            reqDocs[1].type = com.microsoft.msdn.services.documentTypes.common;
            reqDocs[1].selector = "Mtps.Links";
            reqDocs[0] = new com.microsoft.msdn.services.requestedDocument();
            reqDocs[0].type = com.microsoft.msdn.services.documentTypes.primary;
            reqDocs[0].selector = "Mtps.Toc";
            req.requestedDocuments = reqDocs;

            // request
            com.microsoft.msdn.services.getContentResponse response = null;
            try
            {
                response = proxy.GetContent(req);
            }
            catch (SoapException e)
            {
                // Map SoapException to MtpsException.
                throw MapSoapException(e);
            }

            // response
            if (response == null)
                throw new MtpsClientException("An invalid response was returned from the web service.");

            // Either document may be absent; its object then stays null and TocInfo carries that
            // null, which the caller checks before use.
            XmlElement tocElement = GetPrimaryDocument(response, "Mtps.Toc");
            XmlElement linksElement = GetCommonDocument(response, "Mtps.Links");
            Toc toc = null;
            if (tocElement != null)
            {
                // XmlNodeReader lets the serializer read directly from the returned element, with
                // no round trip through text.
                XmlNodeReader r = new XmlNodeReader(tocElement);
                toc = (Toc)TocSerializer.Deserialize(r);
            }

            Links links = null;
            if (linksElement != null)
            {
                XmlNodeReader r = new XmlNodeReader(linksElement);
                links = (Links)LinksSerializer.Deserialize(r);
            }
            return new TocInfo(toc, links);
        }

        /// <summary>
        /// The root key is fixed and does not depend on the arguments; only the target comes from
        /// id, with version overriding the service-reported version when it is non-empty.
        /// </summary>
        public com.microsoft.msdn.services.navigationPathNode[] GetNavigationPath(string id, string locale, string version)
        {
            var navRoot = new com.microsoft.msdn.services.navigationKey();
            // This will get the entire .NET Framework Library.
            // To read a navigation path of a specific project, use MSDN "Box ID".
            // For example to read navigation path for .NET Framework Reference Source, use Box ID '218510d1'.
            // You can read that Box ID from MSDN URL:
            // http://msdn.microsoft.com/en-us/library/ff638062(v=MSDN.10).aspx
            navRoot.contentId = "ms310241";
            navRoot.locale = "en-us";
            navRoot.version = "msdn.10";

            // Costs one extra GetContent round trip to learn the target's content id, locale and
            // version.
            var navigationKeyFromId = GetNavigationKeyFromId(id);
            if (!string.IsNullOrEmpty(version))
                navigationKeyFromId.version = version;

            var request = new com.microsoft.msdn.services.getNavigationPathsRequest();
            request.root = navRoot;
            request.target = navigationKeyFromId;
            com.microsoft.msdn.services.getNavigationPathsResponse response = null;
            try
            {
                response = proxy.GetNavigationPaths(request);
            }
            catch (SoapException e)
            {
                // Map SoapException to MtpsException.
                throw MapSoapException(e);
            }

            // Throws when no path comes back; otherwise only the nodes of the first path are
            // returned and any further paths are ignored.
            if ((response == null) || response.navigationPaths.Length == 0)
                throw new MtpsClientException("No navigation information was returned from the web service.");
            return response.navigationPaths[0].navigationPathNodes;
        }

        /// <summary>
        /// Asks for the content with the locale fixed to en-us and no version, then copies back
        /// whatever content id, locale and version the service reports for it.
        /// </summary>
        public com.microsoft.msdn.services.navigationKey GetNavigationKeyFromId(string id)
        {
            var request = new com.microsoft.msdn.services.getContentRequest();
            request.contentIdentifier = id;
            request.locale = "en-us";
            com.microsoft.msdn.services.getContentResponse response = null;
            try
            {
                response = proxy.GetContent(request);
            }
            catch (SoapException e)
            {
                // Map SoapException to MtpsException.
                throw MapSoapException(e);
            }
            var navigationKey = new com.microsoft.msdn.services.navigationKey();
            navigationKey.contentId = response.contentId;
            navigationKey.locale = response.locale;
            navigationKey.version = response.version;
            return navigationKey;
        }

        /// <summary>
        /// Example: the path to ms229335 is fetched with an empty version, so the reported version
        /// is kept. If the path's last node has that content id, its navigation node key, not its
        /// content node key, is used as the subtree root; otherwise the fixed fallback below is
        /// returned with an empty version.
        /// </summary>
        public com.microsoft.msdn.services.navigationKey getClassLibraryRootNavigationKey()
        {
            // 'Browse' topic is the top of 'Browse' TOC branch that we parse.
            var providerRootPath = GetNavigationPath("ms229335", "en-us", ""); // box id for 'Browse' topic
            com.microsoft.msdn.services.navigationKey subTreeNavigationKey;
            // Reads the last element, so this relies on GetNavigationPath having returned at least
            // one node.
            if (providerRootPath[providerRootPath.Length - 1].contentNodeKey.contentId == "ms229335")
            {
                // Simple - 'Browse' is the last node of the path.
                subTreeNavigationKey = providerRootPath[providerRootPath.Length - 1].navigationNodeKey;
            }
            else
            {
                // Not simple - use a fixed node.
                subTreeNavigationKey = new com.microsoft.msdn.services.navigationKey();
                // Use box id for 'Getting Assistance_Visual_Studio_and_.NET_Framework' node.
                subTreeNavigationKey.contentId = "dd429917";
                subTreeNavigationKey.locale = "en-us";
                subTreeNavigationKey.version = "";
            }
            return subTreeNavigationKey;
        }

        /// <summary>
        /// Compares format names with ignoreCase set, so "mtps.toc" would also match; returns the
        /// first match, or null when none match.
        /// </summary>
        private XmlElement GetPrimaryDocument(com.microsoft.msdn.services.getContentResponse response, string format)
        {
            foreach (var primary in response.primaryDocuments)
            {
                if (string.Compare(primary.primaryFormat, format, true) == 0)
                    return primary.Any;
            }
            return null;
        }

        /// <summary>
        /// A common document holds an array of elements, and only the first one is returned.
        /// </summary>
        private XmlElement GetCommonDocument(com.microsoft.msdn.services.getContentResponse response, string format)
        {
            foreach (var common in response.commonDocuments)
            {
                if (string.Compare(common.commonFormat, format, true) == 0)
                    return common.Any[0];
            }
            return null;
        }

        /// <summary>
        /// Returns the exception rather than throwing it, so each caller writes throw
        /// MapSoapException(e) and the SoapException is passed on to the new exception.
        /// </summary>
        private Exception MapSoapException(SoapException e)
        {
            XmlNode detailNode = e.Detail;
            string eventId = null;
            string helpLink = null;
            string errorMessage = null;
            string source = null;
            // Check for namespace and local name of the <Detail/> element to see if it's an MTPS exception
            // If it is and the exception provides details about the source of the error, get it
            if ((detailNode.NamespaceURI == "urn:msdn-com:public-content-syndication")
                && (detailNode.LocalName == "mtpsFaultDetail"))
            {
                // The XPath queries below use the mtps prefix, which only resolves through this
                // manager mapping it to the syndication namespace.
                XmlNamespaceManager namespaceManager = new XmlNamespaceManager(detailNode.OwnerDocument.NameTable);
                namespaceManager.AddNamespace("mtps", "urn:msdn-com:public-content-syndication");
                if (detailNode.LocalName == "mtpsFaultDetail")
                {
                    XmlNode helpLinkNode = detailNode.SelectSingleNode("mtps:helpLink", namespaceManager);
                    if (helpLinkNode != null)
                        helpLink = helpLinkNode.InnerText;
                    XmlNode eventIdNode = detailNode.SelectSingleNode("mtps:eventId", namespaceManager);
                    if (eventIdNode != null)
                        eventId = eventIdNode.InnerText;
                    XmlNode sourceNode = detailNode.SelectSingleNode("mtps:source", namespaceManager);
                    if (sourceNode != null)
                        source = sourceNode.InnerText;
                }
            }

            // Construct error message.
            errorMessage = "ERROR: The MSDN web service reported the following error: " + e.Message;
            // The event id line is always written, either with its value or as a note that none
            // was reported, while the source and help link lines are written only when those
            // values are non-empty.
            if ((eventId != null) && (eventId.Length > 0))
                errorMessage += "\nThe event ID was " + eventId;
            else
                errorMessage += "\nNo event ID was reported.";
            if ((source != null) && (source.Length > 0))
                errorMessage += "\nThe source was " + source;
            if ((helpLink != null) && (helpLink.Length > 0))
                errorMessage += "\nFor more infomation, see " + helpLink;
            return new MtpsClientException(errorMessage, e);
        }
    }
}
