/*
 * xUnit tests that run Helper and AutoUpdateHelper against a short-lived HTTP server on the
 * loopback address. Each test starts its own listener on a free port, and its handler decides the
 * reply from the request path. The tests cover choosing newer or forced older versions, failing on
 * a 404, round-tripping the stored decline, skipping the server after a decline today, and working
 * out a download's file name. The constructor sets XDG_CONFIG_HOME, which .NET on Unix uses for
 * ApplicationData, so every test reads and writes the same temp-folder config.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

namespace Autoupdate_Client.Tests
{
    public class HelperTests
    {
        public HelperTests()
        {
            //keeps the skip memory (under ApplicationData) away from the user's own
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", System.IO.Path.Combine(System.IO.Path.GetTempPath(), "AutoupdateClient.Tests"));
        }

        //serves each request on 127.0.0.1 with respond until the listener is closed
        private static HttpListener Listen(Action<HttpListenerContext> respond, out String baseUrl)
        {
            // Binding to port 0 makes the OS pick a free port, which is read back and released so
            // HttpListener can register a prefix on it.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            baseUrl = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/";
            probe.Stop();

            var listener = new HttpListener();
            listener.Prefixes.Add(baseUrl);
            listener.Start();
            // Requests are answered on a separate thread because the test thread blocks in the
            // synchronous client calls; GetContext waits until a request arrives.
            var thread = new Thread(() =>
            {
                while (listener.IsListening)
                {
                    // Closing the listener makes GetContext throw, and the empty catch lets the
                    // loop end on the next IsListening check; exceptions from respond are
                    // swallowed the same way.
                    try
                    {
                        HttpListenerContext context = listener.GetContext();
                        respond(context);
                        // Closing the response sends it to the client with whatever status,
                        // headers and body respond set.
                        context.Response.Close();
                    }
                    catch (Exception)
                    {
                    }
                }
            });
            // A background thread still blocked in GetContext cannot keep the test process alive.
            thread.IsBackground = true;
            thread.Start();
            return listener;
        }

        private static void Write(HttpListenerContext context, String text)
        {
            byte[] body = Encoding.UTF8.GetBytes(text);
            context.Response.OutputStream.Write(body, 0, body.Length);
        }

        private static void ServeVersion(HttpListenerContext context)
        {
            //path /<version>.xml
            Write(context, "<item><version>" + context.Request.Url.AbsolutePath.Trim('/').Replace(".xml", "") + "</version><url>http://127.0.0.1/Setup.msi</url></item>");
        }

        [Fact]
        public void CheckNewVersion_OffersANewerVersion_AndAnOlderOneOnlyWhenForced()
        {
            Version installed = Version.Parse(Helper.GetInstalledVersion());
            String newer = new Version(installed.Major + 1, 0, 0, 0).ToString();
            String older = new Version(installed.Major - 1, 0, 0, 0).ToString();
            String baseUrl;
            using (Listen(ServeVersion, out baseUrl))
            {
                String downloadUrl, downloadVersion;
                Assert.True(Helper.CheckNewVersion(baseUrl + newer + ".xml", out downloadUrl, out downloadVersion));
                Assert.Equal("http://127.0.0.1/Setup.msi", downloadUrl);
                Assert.Equal(newer, downloadVersion);

                // Without the force argument an older version is rejected and downloadUrl comes
                // back empty.
                Assert.False(Helper.CheckNewVersion(baseUrl + older + ".xml", out downloadUrl, out downloadVersion));
                Assert.Equal("", downloadUrl);
                Assert.True(Helper.CheckNewVersion(baseUrl + older + ".xml", out downloadUrl, out downloadVersion, true));
                Assert.Equal(older, downloadVersion);
            }
        }

        [Fact]
        public void CheckNewVersion_FailsOnAMissingFile_AndOffersNoBlankVersion()
        {
            String baseUrl;
            // Only /missing.xml gets a 404; every other path is answered by ServeVersion.
            using (Listen(context => { if (context.Request.Url.AbsolutePath == "/missing.xml") context.Response.StatusCode = 404; else ServeVersion(context); }, out baseUrl))
            {
                String downloadUrl, downloadVersion;
                // The 404 surfaces as a WebException rather than a false result.
                Assert.Throws<WebException>(() => Helper.CheckNewVersion(baseUrl + "missing.xml", out downloadUrl, out downloadVersion));
                // The path /.xml makes ServeVersion send an empty version element, which is not
                // offered even when forced.
                Assert.False(Helper.CheckNewVersion(baseUrl + ".xml", out downloadUrl, out downloadVersion, true));
            }
        }

        [Fact]
        public void DataConfig_ReadsBackTheDeclineItWrote()
        {
            // Assert.Equal on DateTime compares ticks, so the stored value must keep the time
            // exactly.
            DateTime declined = new DateTime(2026, 12, 24, 10, 30, 0, DateTimeKind.Local);
            Helper.DataConfig.WriteDataConfig("1.2.3.4", declined);

            String version;
            DateTime lastSkipUpdate;
            Helper.DataConfig.ReadDataConfig(out version, out lastSkipUpdate);
            Assert.Equal("1.2.3.4", version);
            Assert.Equal(declined, lastSkipUpdate);
        }

        [Fact]
        public void CheckUpdate_SkipsTheServerOnlyAfterADeclineOfThisVersionToday()
        {
            // Counts server hits so the test can tell whether CheckUpdate contacted the server at
            // all.
            int requests = 0;
            String baseUrl;
            using (Listen(context => { requests++; ServeVersion(context); }, out baseUrl))
            {
                // A decline of the installed version recorded now makes CheckUpdate return false
                // before sending any request.
                Helper.DataConfig.WriteDataConfig(Helper.GetInstalledVersion(), DateTime.Now);
                Assert.False(AutoUpdateHelper.CheckUpdate(baseUrl + "0.0.0.1.xml", "/tmp/install", "Launcher.exe"));
                Assert.Equal(0, requests);

                Helper.DataConfig.WriteDataConfig(Helper.GetInstalledVersion(), DateTime.Now.AddDays(-1));
                Assert.False(AutoUpdateHelper.CheckUpdate(baseUrl + "0.0.0.1.xml", "/tmp/install", "Launcher.exe"));
                Assert.Equal(1, requests);
            }
        }

        [Fact]
        public void GetFileName_FollowsARedirect_ThenTakesTheContentDispositionName_ElseTheUrlEnd()
        {
            // Initialised so the handler lambda may read it; Listen assigns the real value before
            // any request is served.
            String baseUrl = "";
            using (Listen(context =>
            {
                if (context.Request.Url.AbsolutePath == "/latest")
                {
                    // GetFileName has to follow this 302 to /download to see the
                    // Content-Disposition name.
                    context.Response.StatusCode = 302;
                    context.Response.RedirectLocation = baseUrl + "download";
                }
                else if (context.Request.Url.AbsolutePath == "/download")
                {
                    context.Response.AddHeader("Content-Disposition", "attachment; filename=\"GovAMI Setup.msi\"");
                }
            }, out baseUrl))
            {
                Assert.Equal("GovAMI Setup.msi", Helper.GetFileName(baseUrl + "latest"));
                // /files/... gets a plain 200 with no header, so the name falls back to the last
                // URL segment.
                Assert.Equal("GovAMI_Launcher.msi", Helper.GetFileName(baseUrl + "files/GovAMI_Launcher.msi"));
            }
        }

        [Fact]
        public void GetFileName_TakesTheUrlEndWhenTheServerIsDown()
        {
            String baseUrl;
            // Closing at once leaves nothing listening on the port; GetFileName still returns the
            // last URL segment instead of throwing.
            Listen(context => { }, out baseUrl).Close();
            Assert.Equal("Setup.msi", Helper.GetFileName(baseUrl + "files/Setup.msi"));
        }
    }
}
