// Stand-in for Simply Accounting's connection manager client (Simply.ConnectionManagerService), which
// asks the connection manager service on this machine which database server and port serve a
// company file. That service belongs to Simply Accounting, which is not had here: the client
// answers as when the service is not running, and fills in no server or port.
namespace Simply.ConnectionManagerService
{
    public enum ConnectionManagerError
    {
        Connection_Error_Success = 0,
        /// <summary>The connection manager service could not be reached (LorsaNix.LogOn reports noDbConnect).</summary>
        Connection_Error_ServiceNotRunning = 1,
    }
}

namespace Simply.ConnectionManagerServiceClient
{
    using Simply.ConnectionManagerService;

    public class ConnectionManagerServiceClient : System.IDisposable
    {
        /// <summary>Closes the client's channel (a generated service client is disposable).</summary>
        void System.IDisposable.Dispose() { }

        /// <summary>Finds the server and port of the database behind a company's .saj file.</summary>
        public ConnectionManagerError GetConnectionInfo(string fileName, ref string server, ref string port)
        {
            return ConnectionManagerError.Connection_Error_ServiceNotRunning;
        }
    }
}
