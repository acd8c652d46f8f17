using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Web.Services.Protocols;
using MtpsService;
using Xunit;

namespace Zalnolor.MsdnLinksResolver.Tests
{
    /// <summary>
    /// Each test writes a content tree to a temp file and serves it with MtpsServer on a free local
    /// port, on a background thread. It points the service-URL setting at that server and runs the
    /// whole program through Module1.Main, then reads the link files written next to the program's
    /// assembly. Earlier servers keep running until their idle time ends.
    /// </summary>
    public class LinkResolverTests
    {
        /// <summary>
        /// The output files are looked up in the directory of the assembly that holds LinkResolver.
        /// </summary>
        private static readonly string AppPath = Path.GetDirectoryName(typeof(LinkResolver).Assembly.Location);

        // Starts the service stand-in on a free port with the given topics below the 'Browse' node
        // and points the program's service-URL setting at it.
        private static void StartService(string browseTopics)
        {
            var tree = Path.GetTempFileName();
            // Every node inherits locale and version from the root element; the given topics
            // become children of ms229335 inside ms310241.
            File.WriteAllText(tree, "<tree locale='en-us' version='vs.100'><node contentId='ms310241'><node contentId='ms229335'>" + browseTopics + "</node></node></tree>");
            // Port 0 makes the OS choose an unused port; the probe is stopped so that HttpListener
            // can bind that port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var server = new MtpsServer(port, tree);
            // The constructor has already loaded the tree into memory, so the file is no longer
            // needed.
            File.Delete(tree);
            // As a background thread, the server, which only ends after its idle time, does not
            // keep the test process alive.
            new Thread(server.Run) { IsBackground = true }.Start();
            // This must come before any ContentService is created, because the client reads Url in
            // its constructor.
            My.MySettings.Default["Zalnolor_MsdnLinksResolver_com_microsoft_msdn_services_ContentService"] = "http://127.0.0.1:" + port + "/ContentServices/ContentService.asmx";
        }

        // Runs the program and returns the lines of MsdnLinksAll.txt.
        private static string[] Resolve(string browseTopics)
        {
            StartService(browseTopics);
            Module1.Main();
            return File.ReadAllLines(Path.Combine(AppPath, "MsdnLinksAll.txt"));
        }

        [Fact]
        public void ResolveWalksTheSubtreesAndWritesBothLinkFiles()
        {
            // a2 has children, so it is listed as a subtree and its children a3 and a4 are reached
            // through a second TOC request.
            var all = Resolve(
                "<node contentId='a1' assetId='N:Demo' alias='demo'>" +
                "  <node contentId='a2' assetId='T:Demo.Widget' alias='demo.widget'>" +
                "    <node contentId='a3' assetId='M:Demo.Widget.Spin(System.Int32)' alias='demo.widget.spin' />" +
                "    <node contentId='a4' assetId='P:Demo.Widget.Size' alias='Demo.Widget.Size' />" +
                "  </node>" +
                "</node>");

            // Lines have the form lower-cased asset id, content id, alias, separated by '='; the
            // alias keeps its case.
            Assert.Equal(new[] { "n:demo=a1=demo", "t:demo.widget=a2=demo.widget",
                "m:demo.widget.spin(system.int32)=a3=demo.widget.spin", "p:demo.widget.size=a4=Demo.Widget.Size" }, all);
            // Only a4 appears here: its alias differs in case from its lower-cased name, which
            // would fail hasCorrectAlias as in the last check of the alias test.
            Assert.Equal(new[] { "p:demo.widget.size=a4" }, File.ReadAllLines(Path.Combine(AppPath, "MsdnLinks.txt")));

            // A subtree without topics has a links document with no link elements.
            Assert.Empty(Resolve(""));
        }

        [Fact]
        public void OnlyApiLinkKindsAreKeptOncePerAssetId()
        {
            // The k nodes are expected to be kept and the d nodes dropped. d4 repeats k2's id in
            // lower case, d3 has no asset id, and d1 and d2 have other forms.
            var all = Resolve(
                "<node contentId='k1' assetId='N:Demo' /><node contentId='k2' assetId='T:Demo.A' />" +
                "<node contentId='k3' assetId='M:Demo.A.Run' /><node contentId='k4' assetId='P:Demo.A.Size' />" +
                "<node contentId='k5' assetId='E:Demo.A.Changed' /><node contentId='k6' assetId='F:Demo.A.Count' />" +
                "<node contentId='k7' assetId='Overload:Demo.A.Run' /><node contentId='k8' assetId='assetid:T:Demo.B' />" +
                "<node contentId='k9' assetId='T:Demo.List%7e1' />" +
                "<node contentId='d1' assetId='frlrfDemoTopic' /><node contentId='d2' assetId='C:Demo' /><node contentId='d3' />" +
                "<node contentId='d4' assetId='t:demo.a' /><node contentId='d5' assetId='T%3aDemo.A' />");

            // The 'assetid:' prefix of k8 is removed and %7e in k9 becomes '~'; nodes with no
            // alias leave the third field empty.
            Assert.Equal(new[] { "n:demo=k1=", "t:demo.a=k2=", "m:demo.a.run=k3=", "p:demo.a.size=k4=", "e:demo.a.changed=k5=",
                "f:demo.a.count=k6=", "overload:demo.a.run=k7=", "t:demo.b=k8=", "t:demo.list~1=k9=" }, all);
        }

        [Fact]
        public void AliasMustEqualTheApiNameWithoutPrefixAndParameters()
        {
            // The alias is compared with the id stripped of its kind prefix and parameter list; an
            // id with no prefix is compared as it is, and the case must match.
            Assert.True(new Link { assetid = "m:demo.a.run(system.int32,system.string)", contentalias = "demo.a.run" }.hasCorrectAlias());
            Assert.True(new Link { assetid = "demo.a", contentalias = "demo.a" }.hasCorrectAlias());
            Assert.False(new Link { assetid = "t:demo.a", contentalias = "Demo.A" }.hasCorrectAlias());
            Assert.False(new Link { assetid = "t:demo.a", contentalias = "" }.hasCorrectAlias());
        }

        [Fact]
        public void ServiceFaultBecomesMtpsClientException()
        {
            // The tree holds no zz000001, so the server answers with a SOAP fault and HTTP status
            // 500, which the client raises as SoapException.
            StartService("");

            var e = Assert.Throws<MtpsClientException>(() => new MtpsServiceHelper().GetToc("zz000001", "en-us", "vs.100"));
            Assert.StartsWith("ERROR: The MSDN web service reported the following error: ", e.Message);
            Assert.Contains("zz000001", e.Message);
            Assert.IsType<SoapException>(e.InnerException);
        }
    }
}
