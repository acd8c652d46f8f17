// Stand-in for the MTPS content web service that 001 (the links resolver) calls, which can't be had
// here: a small SOAP 1.1 server on 127.0.0.1 that answers GetNavigationPaths and GetContent (the
// Mtps.Toc and Mtps.Links documents) from a content tree read from an XML file, answers an id the tree
// doesn't hold with a SOAP fault, and stops by itself after an idle time.
//
// Usage: mono MtpsService.exe PORT TREE.xml
//
// The tree file nests <node> elements with the attributes contentId, assetId, alias, locale and version
// (locale and version are taken from the nearest node, or the root element, that gives them). The TOC
// of a node lists its child nodes; a child with children of its own is a subtree, and a child may name
// another subtree by its content id in a subTree attribute. The links document of a node holds one link
// per child node.
using System;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace MtpsService
{
    public class MtpsServer
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private static readonly XNamespace Mtps = "urn:msdn-com:public-content-syndication";
        private static readonly XNamespace KeyNs = "urn:mtpg-com:mtps/2004/1/key";
        private static readonly XNamespace TocNs = "urn:mtpg-com:mtps/2004/1/toc";
        private static readonly TimeSpan IdleTime = TimeSpan.FromMinutes(5);

        private readonly XDocument tree;
        private readonly HttpListener listener = new HttpListener();

        public static void Main(string[] args)
        {
            var server = new MtpsServer(int.Parse(args[0]), args[1]);
            Console.WriteLine("MTPS service stand-in listening on http://127.0.0.1:" + args[0] + "/, stops after " + IdleTime.TotalMinutes + " idle minutes.");
            server.Run();
        }

        /// <summary>
        /// Loads the tree and starts listening; requests are answered by Run.
        /// </summary>
        public MtpsServer(int port, string treeFile)
        {
            tree = XDocument.Load(treeFile);
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
        }

        /// <summary>
        /// Answers requests until none comes for the idle time.
        /// </summary>
        public void Run()
        {
            while (true)
            {
                var next = listener.GetContextAsync();
                if (!next.Wait(IdleTime))
                    break;
                Answer(next.Result);
            }
            listener.Close();
        }

        private void Answer(HttpListenerContext context)
        {
            XElement body;
            try
            {
                var request = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First();
                body = request.Name.LocalName == "getNavigationPathsRequest" ? GetNavigationPaths(request) : GetContent(request);
            }
            catch (Exception e)
            {
                context.Response.StatusCode = 500;
                body = new XElement(Soap + "Fault",
                    new XElement("faultcode", "soap:Server"),
                    new XElement("faultstring", e.Message),
                    new XElement("detail", new XElement(Mtps + "mtpsFaultDetail", new XElement(Mtps + "source", e.Source))));
            }
            var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XElement(Soap + "Body", body));
            var bytes = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        private XElement GetContent(XElement request)
        {
            var node = Find((string)request.Element(Mtps + "contentIdentifier"));
            var documents = request.Descendants(Mtps + "requestedDocument")
                .Select(d => (string)d.Element(Mtps + "type") + " " + (string)d.Element(Mtps + "selector")).ToList();
            var children = node.Elements("node").ToList();
            var response = new XElement(Mtps + "getContentResponse", KeyParts(node));
            if (documents.Contains("primary Mtps.Toc"))
                response.Add(new XElement(Mtps + "primaryDocuments", new XElement(Mtps + "primary",
                    new XElement(Mtps + "primaryFormat", "Mtps.Toc"),
                    new XElement(TocNs + "toc", children.Select(c => new XElement(TocNs + "node",
                        new XAttribute("SubTree", (string)c.Attribute("subTree") ?? (c.Elements("node").Any() ? (string)c.Attribute("contentId") : "")),
                        new XAttribute("SubTreeLocale", Inherited(c, "locale")),
                        new XAttribute("SubTreeVersion", Inherited(c, "version"))))))));
            if (documents.Contains("common Mtps.Links"))
                response.Add(new XElement(Mtps + "commonDocuments", new XElement(Mtps + "common",
                    new XElement(Mtps + "commonFormat", "Mtps.Links"),
                    new XElement(Mtps + "links", children.Select(c => new XElement(Mtps + "link",
                        new XElement(Mtps + "assetId", (string)c.Attribute("assetId")),
                        new XElement(KeyNs + "contentId", (string)c.Attribute("contentId")),
                        new XElement(KeyNs + "contentAlias", (string)c.Attribute("alias"))))))));
            return response;
        }

        /// <summary>
        /// The one path from the root node down to the target; none when the target is not below it.
        /// </summary>
        private XElement GetNavigationPaths(XElement request)
        {
            var root = Find((string)request.Element(Mtps + "root").Element(Mtps + "contentId"));
            var target = Find((string)request.Element(Mtps + "target").Element(Mtps + "contentId"));
            var path = target.AncestorsAndSelf("node").Reverse().SkipWhile(n => n != root).ToList();
            return new XElement(Mtps + "getNavigationPathsResponse", new XElement(Mtps + "navigationPaths",
                path.Count == 0 ? null : new XElement(Mtps + "navigationPath", new XElement(Mtps + "navigationPathNodes",
                    path.Select(n => new XElement(Mtps + "navigationPathNode",
                        new XElement(Mtps + "navigationNodeKey", KeyParts(n)),
                        new XElement(Mtps + "contentNodeKey", KeyParts(n))))))));
        }

        private XElement Find(string contentId)
        {
            var node = tree.Descendants("node").FirstOrDefault(n => (string)n.Attribute("contentId") == contentId);
            if (node == null)
                throw new ArgumentException("No content was found for the identifier '" + contentId + "'.");
            return node;
        }

        private static object[] KeyParts(XElement node)
        {
            return new object[] {
                new XElement(Mtps + "contentId", (string)node.Attribute("contentId")),
                new XElement(Mtps + "locale", Inherited(node, "locale")),
                new XElement(Mtps + "version", Inherited(node, "version")) };
        }

        private static string Inherited(XElement node, string attribute)
        {
            return node.AncestorsAndSelf().Select(n => (string)n.Attribute(attribute)).FirstOrDefault(v => v != null) ?? "";
        }
    }
}
