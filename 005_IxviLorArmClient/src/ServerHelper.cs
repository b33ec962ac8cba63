/*
 * Reads the release version record from XML, either from a local file or by an HTTP GET on a web
 * address, and returns it wrapped in a ClientResult. Both paths deserialize into the same
 * MiMfgVersion shape. A non-OK response and any exception thrown along the way are both turned
 * into a failure whose text is built from the "GetMIMfgVersionError" resource, so callers never
 * see an exception.
 */
using System;
using System.Net;
using System.Net.Http;
using System.Resources;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// Utility to work with MiMfgVersion
    /// </summary>
    public static class ServerHelper
    {
        /// <summary>
        /// the name of the MiMfg versionFile
        /// </summary>
        public const string VersionFileName = "MIMfgVersion.xml";
        
        /// <summary>
        /// get MiMfg Version
        /// </summary>
        /// <param name="versionFile">URI of the XML file</param>
        /// <returns>MIMfg Version</returns>
        public static async Task<ClientResult<MiMfgVersion>> GetMiMfgVersion(Uri versionFile)
        {
            try
            {
                // A file URI is read straight from disk through its LocalPath, and no HTTP request
                // is made.
                if (versionFile.IsFile)
                {
                    XmlSerializer remoteVersionSerializer = new XmlSerializer(typeof(MiMfgVersion));
                    using (System.IO.FileStream filestream = System.IO.File.OpenRead(versionFile.LocalPath))
                    {
                        return ClientResult.Ok((MiMfgVersion)remoteVersionSerializer.Deserialize(filestream));
                    }
                }

                // For any URI that is not a file, the client is created and disposed within this
                // call.
                using (HttpClient httpClient = new HttpClient())
                {
                    using (HttpResponseMessage response = await httpClient.GetAsync(versionFile).ConfigureAwait(false))
                    {
                        // Only status 200 is deserialized; any other status, including other 2xx
                        // codes, becomes a failure.
                        if (response.StatusCode == HttpStatusCode.OK)
                        {
                            XmlSerializer remoteVersionSerializer = new XmlSerializer(typeof(MiMfgVersion));
                            return ClientResult.Ok(
                                (MiMfgVersion)remoteVersionSerializer.Deserialize(
                                await response.Content.ReadAsStreamAsync().ConfigureAwait(false)));
                        }
                        else
                        {
                            // Failed to get XML file.
                            return ClientResult.Fail<MiMfgVersion>(string.Format(
                                new ResourceManager("IxviLor.Arm.Client.Properties.Resources", typeof(ServerHelper).Assembly).GetString("GetMIMfgVersionError") ?? "{0}",
                                response.ReasonPhrase));
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Catches a null URI, a missing file, malformed XML and network errors alike. When
                // the resource string is absent, the "{0}" fallback makes the message the bare
                // exception text.
                return ClientResult.Fail<MiMfgVersion>(string.Format(
                    new ResourceManager("IxviLor.Arm.Client.Properties.Resources", typeof(ServerHelper).Assembly).GetString("GetMIMfgVersionError") ?? "{0}",
                    e.Message));
            }
        }
    }
}
