// Stand-in for the Zebra printer SDK (Zebra.Sdk.Comm, Zebra.Sdk.Printer), which is not served.
// A plain stand-in, not a printer: TcpConnection opens a real TCP connection and writes the bytes
// it is given; the printer status reports ready while the connection is open. Members that
// 004 AlneDex calls only.
using System;
using System.Net.Sockets;

namespace Zebra.Sdk.Comm
{
    public class ConnectionException : Exception
    {
        public ConnectionException(string message, Exception inner) : base(message, inner) { }
    }

    public interface Connection
    {
        bool Connected { get; }
        void Open();
        void Write(byte[] data);
        void Close();
    }

    public class TcpConnection : Connection
    {
        private readonly string address;
        private readonly int port;
        private TcpClient client;

        public TcpConnection(string address, int port)
        {
            this.address = address;
            this.port = port;
        }

        public bool Connected => client != null && client.Connected;

        public void Open()
        {
            try
            {
                client = new TcpClient();
                client.Connect(address, port);
            }
            catch (Exception e)
            {
                Close();
                throw new ConnectionException(e.Message, e);
            }
        }

        public void Write(byte[] data)
        {
            if (!Connected) throw new ConnectionException("Connection is not open", null);
            try { client.GetStream().Write(data, 0, data.Length); }
            catch (Exception e) { throw new ConnectionException(e.Message, e); }
        }

        public void Close()
        {
            client?.Close();
            client = null;
        }
    }
}

namespace Zebra.Sdk.Printer
{
    using Zebra.Sdk.Comm;

    public class PrinterStatus
    {
        public bool isReadyToPrint;
        public bool isHeadCold;
        public bool isHeadOpen;
        public bool isHeadTooHot;
        public bool isPaperOut;
        public bool isPaused;
        public bool isReceiveBufferFull;
        public bool isRibbonOut;
    }

    public class ZebraPrinter
    {
        private readonly Connection connection;

        internal ZebraPrinter(Connection connection) { this.connection = connection; }

        public PrinterStatus GetCurrentStatus()
        {
            if (!connection.Connected) throw new ConnectionException("Connection is not open", null);
            // Reports ready without querying the printer; the Zebra SDK sends a status request
            // over the connection and builds the status from the printer's reply.
            return new PrinterStatus { isReadyToPrint = true };
        }
    }

    public static class ZebraPrinterFactory
    {
        public static ZebraPrinter GetInstance(Connection connection) => new ZebraPrinter(connection);
    }
}
