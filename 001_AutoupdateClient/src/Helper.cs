/*
 * Static helpers for the update flow: fetching and comparing the server's version, working out the
 * installer's file name, reading the running program's version, and keeping a small per-user
 * record of the last skipped update. CheckNewVersion reads an XML document whose root item element
 * holds version and url, and compares the two versions as System.Version values. GetFileName
 * queries the server with HEAD requests, follows redirects itself, then reads Content-Disposition,
 * and falls back to the URL path. DataConfig stores the version string and the skip time as a
 * binary file in nested folders under the roaming application-data directory, creating those
 * folders when needed.
 */
using System;
using System.Reflection;
using System.Net;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Net.Cache;

namespace Autoupdate_Client
{
    public static class Helper
    {
        public static bool CheckNewVersion(String checkUrl, out String downloadUrl, out String downloadVersion,  bool isForced = false)
        {
            downloadUrl = "";
            downloadVersion = "";
            String newVersion = "";
            String newDownloadUrl = "";

            //current version
            String currentVersion = GetInstalledVersion();           
          
            //check new update
            XmlDocument doc = new XmlDocument();
            // A 4000 ms timeout bounds the wait. A request failure, a missing item, version or url
            // element, or an unparsable version throws to the caller, and CheckUpdate swallows it.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(checkUrl);
            request.Timeout = 4000;
            using (Stream stream = request.GetResponse().GetResponseStream())
            {
                XmlTextReader reader = new XmlTextReader(stream);
                // DTDs are ignored and the resolver is cleared, so no external entities are
                // fetched while the document loads.
                reader.DtdProcessing = DtdProcessing.Ignore;
                reader.XmlResolver = null;
                doc.Load(reader);
                // The absolute path /item matches only when item is the root element.
                XmlNode itemNode = doc.DocumentElement.SelectSingleNode("/item");
                newVersion = itemNode["version"].InnerText;
                newDownloadUrl = itemNode["url"].InnerText;
            }
            // The current version is empty when there is no entry assembly, because
            // GetInstalledVersion returns an empty string in that case.
            if (String.IsNullOrWhiteSpace(newVersion) || String.IsNullOrWhiteSpace(currentVersion))
            {
                return false;
            }

            //compare
            System.Version newCompareVersion = System.Version.Parse(newVersion);
            System.Version currentCompareVersion = System.Version.Parse(currentVersion);
            if (newCompareVersion.CompareTo(currentCompareVersion) > 0 || isForced)
            {
                downloadUrl = newDownloadUrl;
                downloadVersion = newVersion;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the name to save the download under. Network errors are swallowed so that the
        /// URL fallback below still applies.
        /// </summary>
        public static String GetFileName(String url)//note: an http request
        {
            String FileName = String.Empty;
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                // Caching is turned off and redirects are not followed automatically, so the
                // redirect status and the Location header stay visible here.
                request.CachePolicy = new HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore);
                request.Method = "HEAD";
                request.AllowAutoRedirect = false;
                //Get the response
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                {
                    // Did we get redirected?
                    if (response.StatusCode.Equals(HttpStatusCode.Found) || response.StatusCode.Equals(HttpStatusCode.Moved) || response.StatusCode.Equals(HttpStatusCode.Redirect) || response.StatusCode.Equals(HttpStatusCode.MovedPermanently))
                    {
                        // If the response URL is different from the request URL, it's a redirect
                        if (response.Headers["Location"] != null)
                        {
                            // Found and Redirect are both 302, and Moved and MovedPermanently are
                            // both 301. Each redirect is followed by a recursive call on the new
                            // location, and that call's own fallback uses the new location's path.
                            FileName = GetFileName(response.Headers["Location"]);
                            return FileName;
                        }
                    }
                    // Check the ContentDisposition
                    if (response.Headers["content-disposition"] != null)
                    {
                        var contentDisposition = response.Headers["content-disposition"];
                        if (!string.IsNullOrEmpty(contentDisposition))
                        {
                            // The match ignores case and takes the text after filename= up to the
                            // next semicolon. For example, attachment; filename="setup.msi";
                            // size=10 gives "setup.msi" with its quotes, which are stripped below.
                            int fileNameIndex = contentDisposition.IndexOf("filename=", StringComparison.CurrentCultureIgnoreCase);
                            if (fileNameIndex >= 0)
                                FileName = contentDisposition.Substring(fileNameIndex + "filename=".Length).Split(';')[0].Trim();

                            if (FileName.StartsWith("\"") && FileName.EndsWith("\""))
                            {
                                FileName = FileName.Substring(1, FileName.Length - 2);
                            }
                            // Path.GetFileName drops any directory part the header carries, so
                            // only a bare name is joined to the temp path.
                            FileName = Path.GetFileName(FileName);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // Otherwise just get the end of the URL
            if (string.IsNullOrEmpty(FileName))
            {
                // Without a usable header, the last segment of the URL path is used, so a path of
                // /files/setup.msi gives setup.msi; the query string is not part of LocalPath.
                var uri = new Uri(url);
                FileName = Path.GetFileName(uri.LocalPath);
            }

            return FileName;
        }

        /// <summary>
        /// The entry assembly is the program that started the process; the result is empty when
        /// there is none, for example when running under some unmanaged hosts.
        /// </summary>
        public static String GetInstalledVersion()
        {
            Assembly assembly = Assembly.GetEntryAssembly();
            if(assembly != null)
            {
                return assembly.GetName().Version.ToString();
            }
            return "";
        }

        public class DataConfig
        {
            /// <summary>
            /// Appended to the launcher file name to form the name of the config file.
            /// </summary>
            private const String _FileSuffixName = "58065.DataConfig.dat";

            /// <summary>
            /// Holds the two persisted values. It is written field by field with BinaryWriter, so
            /// the Serializable attribute plays no part in the file format.
            /// </summary>
            [Serializable]
            private class DataUserConfig
            {
                public String Version = "";
                public DateTime LastSkipUpdate = DateTime.MinValue;
            }

            /// <summary>
            /// Returns an empty string if a folder cannot be created; the read then finds no file,
            /// and the write fails inside its own catch.
            /// </summary>
            public static String GetAppDataPath(String suffix)
            {
                //get path
                String appDataPath = "";
                try
                {
                    String dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"/CYVORIA";
                    if (!Directory.Exists(dir))
                    {
                        Directory.CreateDirectory(dir);
                    }
                    dir += @"/GovAMI_Launcher";
                    if (!Directory.Exists(dir))
                    {
                        Directory.CreateDirectory(dir);
                    }
                    appDataPath = dir + @"/GovAMI_Launcher." + suffix;
                }
                catch (Exception)
                {
                }
                return appDataPath;
            }

            public static void WriteDataConfig(String version, DateTime lastSkipUpdate)
            {
                var appDataPath = GetAppDataPath(_FileSuffixName);

                //write
                try
                {
                    // FileMode.Create replaces any earlier record, so the file only ever holds the
                    // most recent skip.
                    using (FileStream fs = new FileStream(appDataPath, FileMode.Create, FileAccess.Write))
                    {
                        DataUserConfig config = new DataUserConfig();
                        config.Version = version;
                        config.LastSkipUpdate = lastSkipUpdate;

                        using (var writer = new BinaryWriter(fs))
                        {
                            writer.Write(config.Version ?? "");
                            // ToBinary keeps the DateTime kind along with the ticks, so FromBinary
                            // restores a local time as local. The order, string first and then
                            // Int64, must match ReadDataConfig.
                            writer.Write(config.LastSkipUpdate.ToBinary());
                        }
                    }
                }
                catch (Exception)
                {
                }
            }

            /// <summary>
            /// The defaults, an empty version and MinValue, are kept when the file is missing,
            /// unreadable or truncated. Those values never match in CheckUpdate, so the update
            /// check runs.
            /// </summary>
            public static void ReadDataConfig(out String version, out DateTime lastSkipUpdate)
            {
                version = "";
                lastSkipUpdate = DateTime.MinValue;

                var appDataPath = GetAppDataPath(_FileSuffixName);

                //read
                if (File.Exists(appDataPath))
                {
                    try
                    {
                        using (FileStream fs = new FileStream(appDataPath, FileMode.Open, FileAccess.Read))
                        {
                            DataUserConfig config = new DataUserConfig();
                            using (var reader = new BinaryReader(fs))
                            {
                                config.Version = reader.ReadString();
                                config.LastSkipUpdate = DateTime.FromBinary(reader.ReadInt64());
                            }
                            // The out values are assigned only after both reads succeed, so a
                            // partly read file leaves both defaults in place.
                            version = config.Version;
                            lastSkipUpdate = config.LastSkipUpdate;
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }

        }
    }
}
