// Stand-in for the QBFC 12 COM interop (Interop.QBFC12) that talks to QuickBooks Desktop.
// QuickBooks Desktop is not had here: opening a session answers as QuickBooks does when it is
// not running, with the COM error that MIQBInterface.LogOn catches, so no request ever reaches it.
using System;
using System.Runtime.InteropServices;

namespace Interop.QBFC12
{
    public enum ENConnectionType { ctLocalQBD }
    public enum ENOpenMode { omDontCare, omMultiUser }

    /// <summary>The connection and session to a running QuickBooks Desktop.</summary>
    public class QBSessionManager
    {
        // HRESULT of a COM call that QuickBooks could not serve.
        private const int E_FAIL = unchecked((int)0x80004005);

        public void OpenConnection2(string appID, string appName, ENConnectionType connType) { }

        /// <summary>QuickBooks is not running on this machine, and it cannot be started.</summary>
        public void BeginSession(string qbFile, ENOpenMode openMode)
        {
            throw new COMException("Could not start QuickBooks.", E_FAIL);
        }

        public string[] QBXMLVersionsForSession() { throw NoSession(); }

        public string GetCurrentCompanyFileName() { throw NoSession(); }

        public IMsgSetRequest CreateMsgSetRequest(string country, short majorVersion, short minorVersion) { throw NoSession(); }

        public IMsgSetResponse DoRequests(IMsgSetRequest request) { throw NoSession(); }

        public void EndSession() { }

        public void CloseConnection() { }

        private static COMException NoSession()
        {
            return new COMException("A QuickBooks session has not been begun.", E_FAIL);
        }
    }
}
