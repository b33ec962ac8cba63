/*
 * Resolves named secret values for the host process, first from a DPAPI-protected userSettings
 * section in one of two config files and otherwise from a remote WCF key service. The static
 * constructor runs Init, which sets up log files, finds the hosting assembly, reads its
 * Authenticode signing certificate, works out the config paths, reads a serial number from SQL
 * Server and seeds the config files with an encrypted settings block. Service requests are
 * RSA-encrypted with the certificate's public key, and responses are AES-decrypted with a key
 * derived from the certificate's serial number and thumbprint. Static fields cache these results
 * between calls, and many failures are logged to text files and then swallowed.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Security.AccessControl;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Text;
using System.Web;
using System.Web.Hosting;
using System.Xml;
using System.Xml.Linq;
using ZenveNor.Client.IxviLorKeysServiceReference;

namespace ZenveNor.Client
{
    public sealed class ZenveNorClient
    {
        /// <summary>
        /// Each member's ToString text is used both as the setting name looked up in the config
        /// section and as the key sent to the service, so renaming a member changes what is
        /// requested.
        /// </summary>
        public enum ReqKey
        {
            SA_P, //for Sql login using SA_U privileged login 
            SA_U, //for Sql login using SA_U privileged login 
            SA_OldP,
            EnDe_P,
            EnDe_SBM,
            QBOCert,
            Init,
            Init_Offline,
            SRN_QBOClientId, //QBO ClientId
            SRN_QBOClientSecret,
            SRN_QBOSecurityKey,
            SRN_IntacctP,
            SRN_PeachtreeP,
            Dev_QBOClientId,
            Dev_QBOClientSecret
        };
        
        /// <summary>
        /// Info entries are written only when the IsLogAllLevels app setting is "True". Error and
        /// Warning entries are always attempted.
        /// </summary>
        enum LogLevel
        {
            Error,
            Info,
            Warning
        }

        /// <summary>
        /// Serial number put in front of each service request. GetValue and GetAzureSvcAddress
        /// adopt a caller's value only while this is blank, but SetOfflineValue overwrites it.
        /// </summary>
        static string _serNum;
        /// <summary>
        /// Maps CPathA and CPathB to config file paths. Either key may be absent, and every reader
        /// checks for that.
        /// </summary>
        static Dictionary<string, string> _configPaths;
        /// <summary>
        /// Also decides where the certificate is read from. Init skips seeding when this path
        /// contains "ZenveNor.Gen".
        /// </summary>
        static string _asmLoc;
        /// <summary>
        /// Encode and Decode both dereference this, so every service call needs it to be set.
        /// </summary>
        static X509Certificate2 _cert;
        /// <summary>
        /// Cached connection string, so GetSerNum reads and decrypts the XML file only once.
        /// </summary>
        static string _conStr;
        /// <summary>
        /// Always two entries once built. Log writes to the first and falls back to the last.
        /// </summary>
        static List<string> _logPaths;
        const string CPathA = "CPathA";//options config file
        const string CPathB = "CPathB";//machine config file
        
        /// <summary>
        /// Raw XML for the whole userSettings section. Both config writers store it, and
        /// GetInitSetting returns it once cached.
        /// </summary>
        static string _initSetting;
        /// <summary>
        /// "password;salt" pair of Base64 strings, cached after first use by GetConStr.
        /// </summary>
        static string _initK;
        
        /// <summary>
        /// Appended as the database when the connection string names none.
        /// </summary>
        const string SystemDbName = "MISBMM64";
        /// <summary>
        /// Replaces the CommonApplicationData folder for config and log files when RunningInAzure
        /// is true.
        /// </summary>
        const string CommonClientFolderForAzure = @"C:\home\_ZenveNor.Client\";
        
        #region Client Interface
        
        /// <summary>
        /// Only the static constructor calls this. The instance holds no state of its own, since
        /// everything Init sets is static.
        /// </summary>
        private ZenveNorClient()
        {
            Init();
        }
       
        /// <summary>
        /// Runs before the first use of any static member, so Init has finished, or thrown, before
        /// GetValue or GetAzureSvcAddress runs.
        /// </summary>
        static ZenveNorClient()
        {
            KeyMgrClient = new ZenveNorClient();
        }
        
        static ZenveNorClient KeyMgrClient { get; }
        
        /// <summary>
        /// Tries the config files first and falls back to the service. A value that came from the
        /// service triggers a forced rewrite of the protected section, so the next call can be
        /// answered from config. GetValConfig can itself re-run Init when it finds nothing, before
        /// the service is tried.
        /// </summary>
        public static string GetValue(ReqKey reqKey, string serNum = null)
        {
            // Keeps an existing serial number and adopts the caller's only when none is cached.
            _serNum = string.IsNullOrWhiteSpace(_serNum) && !string.IsNullOrWhiteSpace(serNum) ? serNum : _serNum;
            string val = null;
            try
            {
                val = GetValConfig(reqKey);
                if (!string.IsNullOrWhiteSpace(val))
                {
                    return val;
                }
                
                val = GetValueSvc(reqKey);
                if (!string.IsNullOrWhiteSpace(val))
                {
                    // A forced reset rewrites file A even if it is protected and recent.
                    // SetValConfig still updates file B first, and B keeps its own recency check.
                    SetValConfig(true);
                }
            }
            catch (Exception ex)
            {
                Log(nameof(GetValue), ex);
                throw ex;
            }
            return val;
        }

        /// <summary>
        /// Asks the service for Init_Offline, which GetValueSvc leaves undecoded. It writes that
        /// text to ZenveNor_Gen.txt and returns a message naming both the value and the file.
        /// GetInitSetting later reads and decodes the same file on a machine that cannot reach the
        /// service.
        /// </summary>
        internal static string SetOfflineValue(string serNum)
        {
            string ret;
            try
            {
                // Unlike GetValue, this always replaces the cached serial number with the
                // argument.
                _serNum = serNum;
                var offlineStr = GetValueSvc(ReqKey.Init_Offline);                               
                var path= WriteOfflineValue(offlineStr);
                ret = Environment.NewLine + " " + Environment.NewLine
                    + " Generated Offline value: " + offlineStr + " " + Environment.NewLine + " "
                    + Environment.NewLine + " File to send to client: " + path;
            }
            catch (Exception ex)
            {
                Log(nameof(SetOfflineValue) + ": ", ex);
                throw ex;
            }

            return ret;
        }

        /// <summary>
        /// Writes the message to CommonApplicationData\_ZenveNor.Client\ZenveNor_Gen.txt, creating
        /// the folder and file if needed, and returns the file path.
        /// </summary>
        static string WriteOfflineValue(string msg)
        {
            string path=string.Empty;
            try
            {
                path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                                   ?.TrimEnd(Path.DirectorySeparatorChar) +
                                   Path.DirectorySeparatorChar + "_ZenveNor.Client" +
                                   Path.DirectorySeparatorChar;
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                // GetDirectoryName on a path ending in a separator returns the folder itself. For
                // example, "C:\ProgramData\_ZenveNor.Client\" becomes
                // "C:\ProgramData\_ZenveNor.Client", and then "\ZenveNor_Gen.txt" is appended.
                path = Path.GetDirectoryName(path)?.TrimEnd(Path.DirectorySeparatorChar) +
                       Path.DirectorySeparatorChar + "ZenveNor_Gen.txt";
                // The file is created first because SetAccessCtrl returns false for a file that
                // does not exist yet.
                if (!File.Exists(path))
                {
                    using (StreamWriter sw = File.AppendText(path))
                    {
                        sw.WriteLine();
                    }
                }

                SetAccessCtrl(path);
                // Replaces the blank line written above, so the file holds only the encoded value.
                File.WriteAllText(path, msg, Encoding.UTF8);
            }
            catch (Exception ex)
            {
                Log("WriteOfflineFile: ", ex);
                throw;
            }

            return path;
        }

        /// <summary>
        /// Checks three sources in order: the cached value, the service's Init response, then the
        /// decoded offline file. Service errors are logged, not thrown, so the offline fallback can
        /// still run. Returns null or blank when every source fails.
        /// </summary>
        static string GetInitSetting()
        {
            if (!string.IsNullOrWhiteSpace(_initSetting))
            {
                return _initSetting;
            }

            //attempt to get init setting from svc
            try
            {
                _initSetting = GetValueSvc(ReqKey.Init);
                if (!string.IsNullOrWhiteSpace(_initSetting))
                {
                    return _initSetting;
                }
            }
            catch (Exception e)
            {
                Log(nameof(GetInitSetting) + " from Svc ", e);
            }

            //attempt to get init setting from Offline file
            if (string.IsNullOrWhiteSpace(_initSetting))
            {
                string offlineStr = null;
                try
                {
                    // This must build the same path as WriteOfflineValue. It uses
                    // CommonApplicationData even when RunningInAzure is true.
                    var path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                                   ?.TrimEnd(Path.DirectorySeparatorChar) +
                               Path.DirectorySeparatorChar + "_ZenveNor.Client" +
                               Path.DirectorySeparatorChar;
                    path = Path.GetDirectoryName(path)?.TrimEnd(Path.DirectorySeparatorChar) +
                           Path.DirectorySeparatorChar + "ZenveNor_Gen.txt";
                    if (File.Exists(path))
                    {
                        offlineStr = File.ReadAllText(path, Encoding.UTF8);
                    }

                    if (!string.IsNullOrWhiteSpace(offlineStr))
                    {
                        // The file holds the undecoded Init_Offline response, so Decode needs this
                        // machine's signing certificate.
                        _initSetting = Decode(offlineStr);
                    }
                }
                catch (Exception ex)
                {
                    Log(nameof(GetInitSetting) + " from Offline file: ", ex);
                }
            }            

            return _initSetting;

        }

        /// <summary>
        /// The order matters. Log writes to _logPaths.First(), GetCert needs _asmLoc, and
        /// GetConfigPaths reuses _asmLoc. If no assembly location is found, GetCert throws, and
        /// because this runs from the static constructor the type then fails to initialize.
        /// GetValConfig can call this again, which redoes every step.
        /// </summary>
        static void Init()
        {
            _logPaths = GetLogPaths();                       
            _asmLoc = GetAsmLoc();           
            _cert = GetCert();
            _configPaths = GetConfigPaths();

            // The generator process stops here, before any database read or config seeding.
            if (   !string.IsNullOrWhiteSpace(_asmLoc) 
                && _asmLoc.Contains("ZenveNor.Gen"))  //no init if is in gen   
            {
                return;
            }            
            
            // A serial number already set by a caller is kept, so the database is read only when
            // none is known.
            _serNum = string.IsNullOrWhiteSpace( _serNum) ? GetSerNum(): _serNum;           
            // Not forced, so protected config files written since midnight yesterday are left
            // untouched.
            SetValConfig(false);
        }

        /// <summary>
        /// Builds "serial;key", or only the key when no serial is known. For example, serial ABC
        /// and EnDe_P give "ABC;EnDe_P". The text is RSA-encoded, sent over a new HTTPS channel,
        /// and the reply is decoded. Faults are rethrown as their code and reason, other errors as
        /// message 1000, and the channel and factory are closed in every case.
        /// </summary>
        static string GetValueSvc(ReqKey reqKey) 
        {
            string key = reqKey.ToString();
            var req = string.IsNullOrWhiteSpace(_serNum) ? $"{key}" : $"{_serNum};{key}";
            var mReq = Encode(req);

            string ret;
            ChannelFactory<IIxviLorKeysService> cf = null;
            IIxviLorKeysService iProxy = null;
            try
            {
                BasicHttpBinding binding = new BasicHttpBinding();
                binding.SendTimeout = TimeSpan.FromMinutes(10);
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                // ServicePointManager.SecurityProtocol is process-wide, so this also sets TLS 1.2
                // for other HTTP traffic in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Adds the certificate's expiry as UTC ticks in a "t" query parameter. With no
                // certificate, no query is added.
                string certQueryStr = _cert == null ? null : $"?t={_cert.NotAfter.ToUniversalTime().Ticks}";
                EndpointAddress remoteAddress = new EndpointAddress(EndpointUri + certQueryStr);
                cf = new ChannelFactory<IIxviLorKeysService>(binding, remoteAddress);
                iProxy = cf.CreateChannel();
                var rStr = iProxy.Get(mReq);
                // Init_Offline stays encoded because it is stored in a file and decoded later by
                // the client that reads it.
                ret = reqKey == ReqKey.Init_Offline? rStr : Decode(rStr);         
            }
            catch (global::System.ServiceModel.FaultException<IxviLorKeysFault> fe)
            {
                Log("GetValueSvc, req=" + req, fe, LogLevel.Error);
                throw new Exception(fe.Code.Name.ToString() + " : " + fe.Reason.ToString());
            }
            catch (Exception ex)
            {
                Log("GetValueSvc, req=" + req, ex, LogLevel.Error);
                throw new Exception("MKey.client.1000: Unable to process request. Contact Administrator.");
            }
            finally
            {
                (iProxy as IClientChannel)?.Close();
                cf?.Close();
            }                   
            // Reached only on success, because both catch blocks throw.
            Log("GetValueSvc responded to req: " + key + ".", LogLevel.Info);
            return ret;
        }       
        
        /// <summary>
        /// Reads the "Value1" setting from the MIConfig_6.4.xml file. A value that does not start
        /// with "server=" (any case) is treated as Base64 ciphertext and decrypted. The string is
        /// then normalized: for example, "Server=s;User Id=u;;" becomes "Server=s;User
        /// Id=u;database=MISBMM64;pooling=false;". Any error returns null.
        /// </summary>
        static string GetConStr()
        {
            string cs = null;
            try
            {
                string cPath = RunningInAzure()
               ? @"C:\home\MIConfig\MIConfig_6.4.xml"
               : Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                     ?.TrimEnd(Path.DirectorySeparatorChar) +
                 string.Format(@"{0}MIConfig{0}MIConfig_{1}.xml",
                     Path.DirectorySeparatorChar, "6.4");
                 
                Log("In GetConStr configPath : " + cPath, LogLevel.Info);
                

                if (File.Exists(cPath))
                {
                    cs = XDocument.Load(cPath)?.Descendants("Settings")?.Descendants("Setting")?
                    .FirstOrDefault(p => p.Element("name")?.Value == "Value1")?.Element("value")?.Value;
                }
                else
                {
                    Log("In GetConStr configPath file does not exist: " + cPath, LogLevel.Info);
                }
                
                
                if (string.IsNullOrWhiteSpace(cs))
                {
                    Log("In GetConStr conStr / value1 not found", LogLevel.Info);
                    return null;
                }

                Log("In GetConStr before decrypt conStr length=" + cs.Length, LogLevel.Info);


                if (!cs.ToLower().StartsWith("server="))
                {
                    // Passing false stops GetValConfig from calling Init, which would come back
                    // here through GetSerNum while the serial number is still blank.
                    _initK = string.IsNullOrWhiteSpace(_initK) ? GetValConfig(ReqKey.EnDe_P, false) : _initK;
                    _initK = string.IsNullOrWhiteSpace(_initK) ? GetValueSvc(ReqKey.EnDe_P) : _initK;
                    if (string.IsNullOrWhiteSpace(_initK))
                    {
                        return null;
                    }

                    // Needs exactly two Base64 parts. The first decodes to UTF-8 password text and
                    // the second is the salt bytes. Any other count gives null.
                    var keyVals = _initK.Split(';');
                    if (keyVals.Length != 2) return null;
                    var baseBytes = Convert.FromBase64String(keyVals[0]);
                    var iPassword = Encoding.UTF8.GetString(baseBytes);
                    var iSalt = Convert.FromBase64String(keyVals[1]);
                    var iBytes = Convert.FromBase64String(cs);
                    byte[] dBytes;
                    using (PasswordDeriveBytes pdb = new PasswordDeriveBytes(iPassword, iSalt))
                    {
                        using (var mStream = new MemoryStream())
                        {
                            var rijndael = Rijndael.Create();
                            try
                            {
                                // Key and IV come from the same PasswordDeriveBytes stream in this
                                // order, 32 bytes then 16. Swapping the two calls would derive
                                // different values.
                                rijndael.Key = pdb.GetBytes(32);
                                rijndael.IV = pdb.GetBytes(16);
                                using (var cStream = new CryptoStream(mStream, rijndael.CreateDecryptor(), CryptoStreamMode.Write))
                                {
                                    cStream.Write(iBytes, 0, iBytes.Length);
                                }
                                dBytes = mStream.ToArray();
                            }
                            finally
                            {
                                rijndael?.Dispose();
                            }
                        }
                    }

                    // The plaintext is read as UTF-16, not UTF-8.
                    cs = Encoding.Unicode.GetString(dBytes);
                    if (string.IsNullOrWhiteSpace(cs))
                        return null;
                }


                // Removes trailing whitespace and any number of trailing semicolons, then adds
                // exactly one, so appended parts always start a new key.
                cs = cs.TrimEnd().TrimEnd(';') + ";";
                if (cs.IndexOf("database=", StringComparison.OrdinalIgnoreCase) < 0)
                {
                    cs = cs + "database=" + SystemDbName + ";";
                }

                if (cs.IndexOf("pooling=", StringComparison.OrdinalIgnoreCase) < 0)
                {
                    cs = cs + "pooling=false;";
                }
            }
            catch (Exception ex)
            {
                Log(nameof(GetConStr) + ": ", ex);
                cs = null;
            }

            Log("In GetConStr conStr length : " + (cs?.Length ?? 0), LogLevel.Info);
            return cs;
        }

        /// <summary>
        /// Reads the first baseLicense value from dbo.MISYSTEM. Returns null when there is no
        /// connection string, no row, or any error (errors are logged). A NULL column gives an
        /// empty string from DBNull.ToString.
        /// </summary>
        static string GetSerNum()
        {
            string serNum = null;
            try
            {
                _conStr = string.IsNullOrWhiteSpace(_conStr) ? GetConStr() : _conStr;
                if (string.IsNullOrWhiteSpace(_conStr))
                {
                    Log("In GetSerNum conStr not found", LogLevel.Info);
                    return null;
                }

                Log("In GetSerNum conStr length : " + _conStr.Length, LogLevel.Info);
                using (var conn = new SqlConnection(_conStr))
                {
                    conn.Open();
                    using (var command = new SqlCommand("SELECT Top 1 baseLicense FROM dbo.MISYSTEM", conn))
                    {
                        serNum = command?.ExecuteScalar()?.ToString();
                        Log("In GetSerNum serNum : " + serNum, LogLevel.Info);
                    }
                }
            }
            catch (SqlException se)
            {
                Log($"GetSerNum : unable to respond. sql ex. SerNum Len= {serNum?.Length ?? 0}, ConStr = {_conStr?.Length ?? 0}, Message: {se?.Message}",
                    LogLevel.Error);
            }
            catch (Exception ex)
            {
                Log($"GetSerNum : unable to respond. Gen ex. SerNum Len= {serNum?.Length}, ConStr = {_conStr?.Length}", ex,
                    LogLevel.Error);
            }

            return serNum;
        }

        /// <summary>
        /// Starts from the entry assembly. Under ASP.NET, where there may be none, it uses this
        /// assembly's module name in the site's bin folder, and those hosted branches return at
        /// once. Otherwise a loaded IxviLor.API.dll replaces whatever was found. As a last resort,
        /// if a loaded module's name contains "UnitTest", it uses this assembly's own location.
        /// </summary>
        static string GetAsmLoc()
        {
            string asmLoc=string.Empty;
            try
            {
                asmLoc = Assembly.GetEntryAssembly()?.Location;
                if (RunningInDebugConfiguration())
                {
                    asmLoc = !string.IsNullOrWhiteSpace(asmLoc) ? typeof(ZenveNorClient).Assembly.Location : asmLoc;
                }

                if (string.IsNullOrWhiteSpace(asmLoc))
                {
                    // MapPath returns null outside a hosted ASP.NET application, so control falls
                    // through to the HttpContext check.
                    var hostedBinPath = HostingEnvironment.MapPath("~/bin");
                    if (!string.IsNullOrWhiteSpace(hostedBinPath))
                    {
                        return asmLoc = $"{hostedBinPath}{Path.DirectorySeparatorChar}{typeof(ZenveNorClient).Assembly.ManifestModule.Name}";
                    }
                    if (HttpContext.Current != null)
                    {
                        // PhysicalApplicationPath ends with a separator, so GetDirectoryName
                        // yields the application root, and "bin" plus the module name is added to
                        // it.
                        string dirPath = Path.GetDirectoryName(HttpContext.Current.Request.PhysicalApplicationPath)
                                             ?.TrimEnd(Path.DirectorySeparatorChar) ?? "";
                        string modifiedPath = string.IsNullOrWhiteSpace(dirPath)
                            ? asmLoc
                            : $@"{dirPath}{Path.DirectorySeparatorChar}bin{Path.DirectorySeparatorChar}{typeof(ZenveNorClient).Assembly.ManifestModule.Name}";
                        asmLoc = modifiedPath;
                        return modifiedPath;
                    }
                }

                // This runs even when a location was already found, so a loaded IxviLor.API.dll
                // takes priority. If only a partial name match exists, FirstOrDefault yields null
                // and the location becomes null.
                if (AppDomain.CurrentDomain.GetAssemblies().Any(y => y.ManifestModule.Name.Contains("IxviLor.API.dll")))
                {
                    asmLoc = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(x => x.ManifestModule.Name.Equals("IxviLor.API.dll"))?.Location;
                }

                if (string.IsNullOrWhiteSpace(asmLoc))
                {
                    if (AppDomain.CurrentDomain.GetAssemblies().Any(y => y.ManifestModule.Name.Contains("UnitTest")))
                    {
                        asmLoc = typeof(ZenveNorClient).Assembly.Location;
                    }
                }
            }
            catch (Exception ex)
            {
                Log(nameof(GetAsmLoc) + ": ", ex);
            }
            Log("In GetAsmLoc location : " + asmLoc, LogLevel.Info);
            return asmLoc;
        }

        /// <summary>
        /// Reads the Authenticode signer certificate from the file at _asmLoc. A blank path or an
        /// unsigned file is logged and surfaces as error 1001.
        /// </summary>
        static X509Certificate2 GetCert()
        {                                
            try
            {
                if (string.IsNullOrWhiteSpace(_asmLoc))
                {
                    throw new Exception("Unable to get type path.");
                }
                return new X509Certificate2(X509Certificate.CreateFromSignedFile(_asmLoc));
            }
            catch (Exception ex)
            {
                Log("GetCert Error. Path = " + _asmLoc, ex, LogLevel.Error);
                throw new Exception("MKey.client.1001: Unable to process request. Contact Administrator.");
            }
            

        }

        /// <summary>
        /// Encrypts the UTF-16 bytes of the message with RSA and OAEP padding, using only the
        /// certificate's public key. OAEP caps the plaintext at a size set by the key, so an overly
        /// long request fails as error 1002.
        /// </summary>
        static string Encode(string msg)
        {
            try
            {
                byte[] dataToEncrypt = new UnicodeEncoding().GetBytes(msg);
                using (RSACryptoServiceProvider csp = new RSACryptoServiceProvider())
                {
                    Log(string.Format("In client Encode msg : {0}, not after: {1}", msg, _cert.NotAfter), LogLevel.Info);
                    csp.FromXmlString(_cert.GetRSAPublicKey().ToXmlString(false));

                    byte[] encryptedData = csp.Encrypt(dataToEncrypt, true);

                    return Convert.ToBase64String(encryptedData);
                }
            }
            catch (Exception ex)
            {
                Log(nameof(Encode), ex); 
                throw new Exception("MKey.client.1002: Unable to process request. Contact Administrator.");
            }
  
        }

        /// <summary>
        /// Expects Base64 of salt (bytes 0-23), IV (24-39), then ciphertext. A 100-byte payload,
        /// for example, leaves 60 bytes of ciphertext. The AES-256-CBC key comes from PBKDF2 with
        /// 1000 iterations over the certificate's serial number and thumbprint. Plaintext is read
        /// as UTF-8, and any failure becomes error 1003.
        /// </summary>
        static string Decode(string msg)
        {
            try
            {
                using (var aes = Aes.Create())
                {
                    var cmBytes = Convert.FromBase64String(msg);
                    var salt = cmBytes.Take(24).ToArray();
                    var iv = cmBytes.Skip(24).Take(16).ToArray();
                    var ciphertext = cmBytes.Skip(40).ToArray();

                    Rfc2898DeriveBytes rfc = new Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(_cert.SerialNumber + _cert.Thumbprint), salt, 1000);
                    aes.Key = rfc.GetBytes(32);
                    aes.Padding = PaddingMode.PKCS7;
                    aes.Mode = CipherMode.CBC;
                    aes.IV = iv;
                    using (MemoryStream memoryStream = new MemoryStream(ciphertext))
                    {
                        using (CryptoStream cryptoStream = new CryptoStream(memoryStream, aes.CreateDecryptor(),
                            CryptoStreamMode.Read))
                        {
                            using (StreamReader streamWriter = new StreamReader(cryptoStream, Encoding.UTF8))
                            {
                                return streamWriter.ReadToEnd();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log(nameof(Decode), ex);
                throw new Exception("MKey.client.1003: Unable to process response. Contact Administrator.");
            }          
        }

        /// <summary>
        /// CPathA is this module's .config file next to the assembly. For example, module M.dll
        /// with location C:\app\Host.exe gives C:\app\M.dll.config. CPathB is the same file name in
        /// the common folder, seeded by copying A, and added only if it exists. A is removed under
        /// ASP.NET hosting or when it cannot be opened for both reading and writing.
        /// </summary>
        static Dictionary<string, string> GetConfigPaths()
        {
            Dictionary<string, string> configPaths = new Dictionary<string, string>();
            
            var asmLoc = string.IsNullOrWhiteSpace(_asmLoc) ? GetAsmLoc() : _asmLoc;
            if (!string.IsNullOrWhiteSpace(asmLoc))
            {
                var asmName = typeof(ZenveNorClient).Assembly.ManifestModule.Name;
                // When the location already is this module, its config file is the location plus
                // ".config".
                var configPath = asmLoc.EndsWith(asmName)
                    ? asmLoc + ".config"
                    : $"{Path.GetDirectoryName(asmLoc)?.TrimEnd(Path.DirectorySeparatorChar)}{Path.DirectorySeparatorChar}{asmName}.config";                
                configPaths.Add(CPathA, configPath);
                
            }
                                                                                  
            var configPath1 = RunningInAzure()
                ? CommonClientFolderForAzure
                : Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                    ?.TrimEnd(Path.DirectorySeparatorChar) +
                  Path.DirectorySeparatorChar + "_ZenveNor.Client" +
                  Path.DirectorySeparatorChar;
            if (!Directory.Exists(configPath1))
            {
                Directory.CreateDirectory(configPath1);                
            }

            configPath1 = configPath1 + typeof(ZenveNorClient).Assembly.ManifestModule.Name + ".config";

            configPaths.TryGetValue(CPathA, out var tempPath);
            // Seeds file B from file A only once, when B is missing, and then opens its
            // permissions.
            if (!File.Exists(configPath1) && !string.IsNullOrWhiteSpace(tempPath) && File.Exists(tempPath))
            {
                File.Copy(tempPath, configPath1);
                SetAccessCtrl(configPath1);
            }
            
            if (!configPaths.ContainsKey(CPathB) && File.Exists(configPath1))
            {
                configPaths.Add(CPathB, configPath1);               
            }
                                                            
            try
            {
                if (!string.IsNullOrWhiteSpace(tempPath))
                {
                    if (HostingEnvironment.IsHosted)
                    {
                        configPaths.Remove(CPathA);
                    }
                    else if (File.Exists(tempPath))
                    {
                        // File.Open with FileMode.Open requests read and write access, so a
                        // read-only file throws here and the catch below removes A.
                        using (FileStream fs = File.Open(tempPath, FileMode.Open))
                        {
                            if (!fs.CanRead || !fs.CanWrite)
                            {
                                configPaths.Remove(CPathA);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                 configPaths.Remove(CPathA);
            }
         
       
            return configPaths;
        }
        
        /// <summary>
        /// Updates file B first, then file A. Either is skipped when its section is missing or
        /// locked. Unless forced, a section that is already protected and was written since
        /// midnight yesterday is left alone. For example, at 15:00 a file written at 09:00 the day
        /// before is skipped. Errors are logged and swallowed.
        /// </summary>
        static void SetValConfig(bool isForceReset = false) //overwrites existing values. careful use only
        {
            try
            {
                SetInCommonConfigPath();
                var configSection = GetUserSection(CPathA);
                if (configSection == null || configSection.ElementInformation.IsLocked)
                    return;
                var config = configSection.CurrentConfiguration;
                string path = configSection.CurrentConfiguration.FilePath;

                if (!isForceReset && configSection.SectionInformation.IsProtected)
                {
                    var lastWrite = File.GetLastWriteTime(path);  
                    if (lastWrite > DateTime.Today.AddDays(-1))
                    {
                        Log("SetValConfig File is protected and recent - no need to set. " + path, LogLevel.Info);
                        return;
                    }

                }

                
                _initSetting = GetInitSetting();
                if (string.IsNullOrWhiteSpace(_initSetting))
                {
                    Log("Unable to get Initial Settings", LogLevel.Warning);
                    return;
                }

                // SetRawXml replaces the whole section, so _initSetting must be the complete
                // section element.
                configSection.SectionInformation.SetRawXml(_initSetting);
                // The section is saved encrypted with the DPAPI-based provider. GetValConfig
                // unprotects it in memory before reading.
                configSection.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");
                configSection.SectionInformation.ForceSave = true;
                config.Save(ConfigurationSaveMode.Full);
                Log("SetValConfig: saved settings in " + path, null, LogLevel.Info);
            }
            catch (Exception ex)
            {
                Log(nameof(SetValConfig), ex);               
            }
        }
        
        /// <summary>
        /// Same steps as SetValConfig, but for file B and never forced, so a protected B written
        /// since midnight yesterday is always kept.
        /// </summary>
        static void SetInCommonConfigPath()
        {
            try
            {
                var configSection = GetUserSection(CPathB);
                if (configSection == null || configSection.ElementInformation.IsLocked)
                    return;
                var config = configSection.CurrentConfiguration;
                string path = configSection.CurrentConfiguration.FilePath;

                    if (configSection.SectionInformation.IsProtected)
                {
                    var lastWrite = File.GetLastWriteTime(path);  
                    if (lastWrite > DateTime.Today.AddDays(-1))
                    {
                        Log("SetInCommonConfigPath File is protected and recent - no need to set. " + path, LogLevel.Info);
                        return;
                    }

                }


                _initSetting = GetInitSetting();
                if (string.IsNullOrWhiteSpace(_initSetting))
                {
                    Log("Unable to get Initial Settings", LogLevel.Warning);
                    return;
                }

                configSection.SectionInformation.SetRawXml(_initSetting);
                configSection.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");
                configSection.SectionInformation.ForceSave = true;
                config.Save(ConfigurationSaveMode.Full);
                Log("SetInCommonConfigPath: saved settings in " + path, null, LogLevel.Info);
            }
            catch (Exception ex)
            {
                Log(nameof(SetInCommonConfigPath) + ": ", ex);
            }
        }

        /// <summary>
        /// With key A, opens file A's userSettings section and resets A to the placeholder if
        /// opening throws. With key B, or with no key when A yields nothing or a locked section,
        /// opens file B and resets B when its section is missing. A locked section is still
        /// returned, so callers check IsLocked.
        /// </summary>
        static ConfigurationSection GetUserSection(string cPathKey = null)
        {
            string configPath = null;
            ConfigurationSection cs = null;
            try
            {
                if (string.IsNullOrWhiteSpace(cPathKey) || cPathKey.Equals(CPathA, StringComparison.OrdinalIgnoreCase))
                {
                    _configPaths?.TryGetValue(CPathA, out configPath);
                    if (!string.IsNullOrWhiteSpace(configPath))
                    {
                        ExeConfigurationFileMap configMap = new ExeConfigurationFileMap {ExeConfigFilename = configPath };
                        cs = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
                            .GetSection($"userSettings/{typeof(ZenveNorClient).Namespace}.Properties.UserSettings");
                    }
                }
            }
            catch (Exception ex)
            {
                ResetConfig(configPath);
                Log("GetUserSection: Unable to get user section from config path A: " + configPath,  ex,
                    LogLevel.Warning);
            }

            try
            {
                // Cleared so the checks after this block refer only to file B. When B was not
                // tried, A's result is returned without further logging.
                configPath = null;
                if ((  string.IsNullOrWhiteSpace(cPathKey) && (cs == null || cs.ElementInformation.IsLocked) )
                     || (!string.IsNullOrWhiteSpace(cPathKey) && cPathKey.Equals(CPathB, StringComparison.OrdinalIgnoreCase))) //get config from common folder for azure or machine
            {
                _configPaths?.TryGetValue(CPathB, out configPath);
                if (!string.IsNullOrWhiteSpace(configPath))
                {
                    ExeConfigurationFileMap configMap = new ExeConfigurationFileMap {ExeConfigFilename = configPath };
                    cs = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
                        .GetSection($"userSettings/{typeof(ZenveNorClient).Namespace}.Properties.UserSettings");
                    if (cs == null)
                    {
                        // The placeholder declares the section, so the next open of this file can
                        // find it.
                        ResetConfig(configPath);
                        return null;
                    }
                }
            }
            
            }
            catch (Exception ex1)
            {
                Log("GetUserSection: Unable to get user section from config path B: ... " + configPath,  ex1,
                    LogLevel.Warning);
                ResetConfig(configPath);
            }

            if (string.IsNullOrWhiteSpace(configPath))
            {
                return cs;
            }
            if (cs == null)
            {
                Log("GetUserSection: No users section found. " + configPath,  LogLevel.Warning);
                return null;
            }
            if (cs.ElementInformation.IsLocked)
            {
                Log("GetUserSection: User Section is Locked. " + configPath,  LogLevel.Warning);
            }                         

            return cs;
        }

        /// <summary>
        /// Overwrites the file with PlaceHolder XML and reopens its permissions. PlaceHolder is
        /// evaluated before the write, so the Endpoint and IsLogAllLevels values read from file B
        /// survive a reset of B itself.
        /// </summary>
        static void ResetConfig(string configPath)
        {
            try
            {
                Log("ResetConfig: Resetting: ... " + configPath,  LogLevel.Info);
                if (!string.IsNullOrWhiteSpace(configPath))
                {
                    File.WriteAllText(configPath, PlaceHolder(), Encoding.UTF8);
                    SetAccessCtrl(configPath);
                }
            }
            catch (Exception ex)
            {
                Log("ResetConfig: Unable to reset: ... " + configPath, ex,
                    LogLevel.Warning);             
            }
        }

        /// <summary>
        /// Reads the named setting's value element text from file A, then from file B. For example,
        /// a setting EnDe_P with value "abc" yields "abc". If nothing is found and isInit is true,
        /// Init runs again to reseed the files, but the value is not reread, so GetValue moves on
        /// to the service.
        /// </summary>
        static string GetValConfig( ReqKey req, bool isInit = true)
        {
            string val = null;
            try
            {
                var configSection = GetUserSection(CPathA);
                if (configSection != null && !configSection.ElementInformation.IsLocked)
                {
                    // This decrypts only in memory, because the configuration is not saved here.
                    configSection.SectionInformation.UnprotectSection();
                    val = ((configSection as ClientSettingsSection)?.Settings?.Get(req.ToString())
                        ?.Value?.ValueXml as XmlElement)?.InnerText;
                }

                if (string.IsNullOrWhiteSpace(val)) //attempt to read locale value from Common/machine path b, for azure
                {
                    configSection = GetUserSection(CPathB);
                    if (configSection != null && !configSection.ElementInformation.IsLocked)
                    {
                        configSection.SectionInformation.UnprotectSection();
                        val = ((configSection as ClientSettingsSection)?.Settings?.Get(req.ToString())
                            ?.Value?.ValueXml as XmlElement)?.InnerText;
                    }
                }
                
                // This is file B's path when B was consulted, otherwise file A's.
                var p = configSection?.CurrentConfiguration?.FilePath;
                if (string.IsNullOrWhiteSpace(val) & isInit)
                {
                    Init();
                }

                Log(!string.IsNullOrWhiteSpace(val)
                    ? "GetValConfig responded to req: " + req.ToString() + ". Current Config Path: " + p
                    : "GetValConfig unable to respond to req: " + req.ToString() + ". No settings found. Current Config Path: " + p, LogLevel.Info);



            }
            catch (Exception ex)
            {
                Log(nameof(GetValConfig), ex);     
            }

            return val;

        }

      

        /// <summary>
        /// Sends the machine name, the current request's absolute URL and the serial number to the
        /// service unencrypted, and returns its reply. It returns null outside an HTTP request or
        /// when no serial number is known. It uses the endpoint without the certificate query and
        /// does not need _cert.
        /// </summary>
        public static string GetAzureSvcAddress(string serNum = null)
        {
            string hostUrl=null;
            string absAddress=null;
            string ret;

            ChannelFactory<IIxviLorKeysService> cf = null;
            IIxviLorKeysService iProxy = null;
            try
            {
                BasicHttpBinding binding = new BasicHttpBinding();
                binding.SendTimeout = TimeSpan.FromMinutes(10);
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // The channel is opened before the parameter checks, and the finally block closes
                // it on the early return too.
                EndpointAddress remoteAddress = new EndpointAddress(EndpointUri);
                cf = new ChannelFactory<IIxviLorKeysService>(binding, remoteAddress);
                iProxy = cf.CreateChannel();
                absAddress = HttpContext.Current?.Request?.Url?.AbsoluteUri;
                hostUrl = Environment.MachineName;
                _serNum = string.IsNullOrWhiteSpace(_serNum) && !string.IsNullOrWhiteSpace(serNum) ? serNum : _serNum;
                Log("GetAzureSvcAddress prior to calling svc: n=" + hostUrl + ", u=" + absAddress + ", s=" + _serNum + ".", LogLevel.Info);
                if (string.IsNullOrWhiteSpace(hostUrl) || string.IsNullOrWhiteSpace(absAddress)
                    || string.IsNullOrWhiteSpace(_serNum))
                {
                    Log("GetAzureSvcAddress One or more param is empty: n=" + hostUrl + ", u=" + absAddress + ", s=" + _serNum + ".", LogLevel.Info);
                    return null;
                }

                ret = iProxy.GetAzureSvcAddress(hostUrl, absAddress, _serNum);
            }
            catch (global::System.ServiceModel.FaultException<IxviLorKeysFault> fe)
            {
                Log("GetAzureSvcAddress failed to respond to request with params : n=" + hostUrl + ", u=" + absAddress + ", s=" + _serNum, fe, LogLevel.Error);
                throw new Exception(fe.Code.Name.ToString() + " : " + fe.Reason.ToString());
            }
            catch (Exception ex)
            {
                Log("GetAzureSvcAddress failed to respond to request with params : n=" + hostUrl + ", u=" + absAddress + ", s=" + _serNum, ex, LogLevel.Error);
                throw new Exception("MKey.client.2000: Unable to process request. Contact Administrator.");
            }
            finally
            {
                (iProxy as IClientChannel)?.Close();
                cf?.Close();
            }

            Log("GetAzureSvcAddress responded to request with params : n=" + hostUrl + ", u=" + absAddress + ", s=" + _serNum + ", a=" + ret + ".", LogLevel.Info);
            return ret;
        }

        #endregion
        
        #region Util

        static void Log(string msg, LogLevel logLevel)
        {
            Log(msg,   null, logLevel);
        }
        
        /// <summary>
        /// Builds one text block with user, machine, time, message and exception details, then
        /// appends it to the first log file, falling back to the last. Info entries are dropped
        /// unless IsLogAllLevels is true, which rereads config file B on every call. If both writes
        /// fail, or _logPaths is still null during the first Init, the block goes to Debugger.Log.
        /// </summary>
        static void Log(string msg, Exception ex, LogLevel logLevel = LogLevel.Error)
        {
            if (!IsLogAllLevels && logLevel == LogLevel.Info)
            {
                return;
            }
            StringBuilder sb = new StringBuilder();
            try
            {

                sb.AppendLine($@"---------------- UN={Environment.UserDomainName}\{Environment.UserName}, MN={Environment.MachineName}, OS={Environment.OSVersion} ---------------");
                sb.AppendLine("Log Level : " + logLevel.ToString());
                sb.AppendLine(DateTime.Now.ToLongTimeString() + " " + DateTime.Now.ToLongDateString() + " ");
                sb.AppendLine("Message  : " + msg);

                try
                {
                    sb.AppendLine("Invoked by  : " + _asmLoc);
                }
                catch (Exception)
                {
                    // ignored
                }

                if (ex != null)
                {
                    sb.AppendLine("Exception  : " + ex);
                    // FaultException's code and reason are listed separately because they hold the
                    // service's own error details.
                    if (ex is global::System.ServiceModel.FaultException fe)
                    {
                        sb.AppendLine("Fault Code  : " + fe?.Code?.Name);
                        sb.AppendLine("Fault Reason  : " + fe?.Reason?.ToString());
                    }

                    sb.AppendLine("InnerException  : " + ex?.InnerException?.Message);
                    sb.AppendLine("StackTrace  : " + ex?.StackTrace);
                }

                try
                {
                    using (StreamWriter sw = File.AppendText(_logPaths.First()))
                    {
                        sw.WriteLine(sb?.ToString());
                    }
                }
                catch (Exception)
                {
                    using (StreamWriter sw = File.AppendText(_logPaths.Last()))
                    {
                        sw.WriteLine(sb?.ToString());
                    }

                }

            }
            catch (Exception ex1)
            {
                Debugger.Log(1, "Logger Write Error : ", ex1 + Environment.NewLine + sb);
            }
        }

        /// <summary>
        /// Uses two files, a and b, in the common folder. A file last written before midnight three
        /// days ago is deleted, and missing files are created with a blank line and opened to
        /// Users. The paths are added before any file work, so the list normally holds both even
        /// when later steps fail silently.
        /// </summary>
        static List<string> GetLogPaths()
        {
            var logPaths = new List<string>();
            try
            {
                var logPath = RunningInAzure()
                ? CommonClientFolderForAzure : Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                                      ?.TrimEnd(Path.DirectorySeparatorChar) +
                                  Path.DirectorySeparatorChar + "_ZenveNor.Client" +
                                  Path.DirectorySeparatorChar;
                logPaths.Add(logPath + "_ZenveNor_Client_log_a.txt");
                logPaths.Add(logPath + "_ZenveNor_Client_log_b.txt");

                foreach (var lp in logPaths.Where(lp => File.Exists(lp) && File.GetLastWriteTime(lp) < DateTime.Today.AddDays(-3)))
                {
                    File.Delete(lp);
                }

                foreach (var lp in logPaths)
                {
                    if (!File.Exists(lp))
                    {
                        using (StreamWriter sw = File.AppendText(lp))
                        {
                            sw.WriteLine();
                        }

                        SetAccessCtrl(lp);
                    }
                }
            }
            catch (Exception )//ignore
            {

            }            
            return logPaths;
        }

        /// <summary>
        /// Adds a FullControl allow rule for the local Users group and clears attributes such as
        /// read-only. Returns false for a blank path, a missing file or any error, which is logged
        /// as a warning.
        /// </summary>
        static bool SetAccessCtrl(string path)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(path))
                {
                    return false;
                }
                if (!File.Exists(path))
                {
                    return false;
                    //when app runs first time not having config in common location;
                }
                FileSecurity fileSecurity = File.GetAccessControl(path);
                fileSecurity.AddAccessRule(new FileSystemAccessRule(@"Users",FileSystemRights.FullControl, AccessControlType.Allow));
                File.SetAccessControl(path, fileSecurity);
                File.SetAttributes(path, FileAttributes.Normal);
                return true;
            }
            catch (Exception e)
            {
                Log("SetAccessCtrl: Unable to set Access Control on path: " + path + " Message: " + e?.Message + " " ,
                    LogLevel.Warning);
                return false;
            }
        }

        /// <summary>
        /// Reads an appSettings value from file B only, and returns null when B is absent. It
        /// reports errors through Debugger.Log rather than Log, because Log calls IsLogAllLevels,
        /// which calls back here.
        /// </summary>
        private static string GetAppSettingValue(string k)
        {
            string ret=null;
            try
            {
                //get app setting from common / machine config
                string cPath = null;
                _configPaths?.TryGetValue(CPathB, out cPath);
                
                if (!string.IsNullOrWhiteSpace(cPath))
                {
                    ExeConfigurationFileMap configMap = new ExeConfigurationFileMap();
                    configMap.ExeConfigFilename = cPath;
                    ret = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
                         .AppSettings?.Settings?[k]?.Value;
                }
            }
            catch (Exception ex)
            {
                Debugger.Log(1, "GetAppSettingSection", "Error getting app settings from config path B. " + ex);
            }

            return ret;
        }

        /// <summary>
        /// True only when the app setting equals "True" in any case. PlaceHolder writes a bool,
        /// which renders as "True" or "False", so the value round-trips.
        /// </summary>
        static bool IsLogAllLevels
        {
            get
            {
                bool ret = false;
                try
                {
                    //get log level from common / machine config
                    var isLogAllLevels = GetAppSettingValue("IsLogAllLevels");
                    ret = !string.IsNullOrWhiteSpace(isLogAllLevels) && isLogAllLevels.Equals("True", StringComparison.OrdinalIgnoreCase);
                }
                catch
                {
                    //ignore
                }

                return ret;
            }
        }

        /// <summary>
        /// Chooses the service address from the "Endpoint" app setting, compared
        /// case-insensitively. "D" and "L" select other hosts, and "P", any other value or no
        /// setting keeps the default.
        /// </summary>
        private static string EndpointUri
        {
            get
            {
                string ep = "https://keymgr.example/KeysService.svc";//default
                try
                {
                    switch (GetAppSettingValue("Endpoint")?.ToUpper())
                    {
                        case "D":
                            ep = "https://keysdev.example/KeysService.svc";
                            break;
                        case "L":
                            ep = "https://localhost:44374/KeysService.svc"; //Enable if using VS
                            break;
                        case "P":
                        default:
                            ep = "https://keymgr.example/KeysService.svc";
                            break;
                    }
                }
                catch
                {
                    //ignore
                }

                return ep;
            }
        }

        static bool RunningInDebugConfiguration()
        {
            return false;
        }

        static bool RunningInAzure()
        {
            // Azure App Service sets WEBSITE_SITE_NAME, so a non-empty value selects the Azure
            // folders.
            return !string.IsNullOrEmpty(Environment.GetEnvironmentVariable("WEBSITE_SITE_NAME"));
        }

        /// <summary>
        /// Minimal config that declares the same userSettings section name GetUserSection looks
        /// for, with one PlaceHolder setting. It carries over Endpoint and IsLogAllLevels from file
        /// B and notes the reset time in UTC.
        /// </summary>
        static string PlaceHolder()
        {
            return
                $@"<?xml version=""1.0"" encoding=""utf-8""?>
<configuration>  
    <configSections>  
        <sectionGroup name=""userSettings"" type=""System.Configuration.UserSettingsGroup, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"">     
            <section name=""{typeof(ZenveNorClient).Namespace}.Properties.UserSettings"" type=""System.Configuration.ClientSettingsSection, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"" allowExeDefinition=""MachineToLocalUser"" requirePermission=""false""/>            
        </sectionGroup>            
    </configSections>            
    <startup>            
        <supportedRuntime version=""v4.0"" sku="".NETFramework,Version=v4.8""/>               
    </startup>               
    <userSettings>               
        <{typeof(ZenveNorClient).Namespace}.Properties.UserSettings>               
            <setting name=""PlaceHolder"" serializeAs=""String"">                  
                <value> PlaceHolder </value>                  
            </setting>                  
        </{typeof(ZenveNorClient).Namespace}.Properties.UserSettings>                  
    </userSettings>                  
    <appSettings>                  
        <add key=""Endpoint"" value=""{GetAppSettingValue("Endpoint")}""/>                    
        <add key=""IsLogAllLevels"" value=""{IsLogAllLevels}""/>
    </appSettings>
    <!--Reset time in UTC : {DateTime.UtcNow} -->
</configuration>";
        }


        #endregion
    }
}
