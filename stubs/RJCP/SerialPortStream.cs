// Stand-in for the RJCP.IO.Ports serial library: SerialPortStream hands on to the framework's
// System.IO.Ports.SerialPort. Mono never raises SerialPort.DataReceived, so a reader thread
// buffers what arrives and raises DataReceived. A pseudo-terminal (socat, as in runs and tests)
// has no modem lines, which Mono's SerialPort insists on setting: it is opened as a plain file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using Sys = System.IO.Ports;

namespace RJCP.IO.Ports
{
    public enum Parity { None = 0, Odd = 1, Even = 2, Mark = 3, Space = 4 }

    public enum StopBits { One = 1, Two = 2, One5 = 3 }

    public enum SerialData { Chars = 1, Eof = 2 }

    public class SerialDataReceivedEventArgs : EventArgs
    {
        public SerialDataReceivedEventArgs(SerialData eventType) { EventType = eventType; }
        public SerialData EventType { get; }
    }

    public class SerialPortStream : IDisposable
    {
        private readonly Sys.SerialPort port = new Sys.SerialPort();
        private readonly Queue<byte> received = new Queue<byte>();
        private Stream stream;
        private volatile bool open;

        public event EventHandler<SerialDataReceivedEventArgs> DataReceived;

        public string PortName { get => port.PortName; set => port.PortName = value; }
        public int BaudRate { get => port.BaudRate; set => port.BaudRate = value; }
        public int DataBits { get => port.DataBits; set => port.DataBits = value; }
        public Parity Parity { get => (Parity)(int)port.Parity; set => port.Parity = (Sys.Parity)(int)value; }
        public StopBits StopBits
        {
            get => port.StopBits == Sys.StopBits.Two ? StopBits.Two : port.StopBits == Sys.StopBits.OnePointFive ? StopBits.One5 : StopBits.One;
            set => port.StopBits = value == StopBits.Two ? Sys.StopBits.Two : value == StopBits.One5 ? Sys.StopBits.OnePointFive : Sys.StopBits.One;
        }
        public bool IsOpen => open;
        public int BytesToRead { get { lock (received) return received.Count; } }

        public void Open()
        {
            try
            {
                port.Open();
                stream = port.BaseStream;
            }
            catch (IOException) when (File.Exists(PortName))
            {
                stream = new FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1);
            }
            open = true;
            new Thread(ReadLoop) { IsBackground = true, Name = "SerialPortStream " + PortName }.Start();
        }

        private void ReadLoop()
        {
            var buffer = new byte[256];
            try
            {
                while (open)
                {
                    int n = stream.Read(buffer, 0, buffer.Length);
                    if (n <= 0) break;
                    lock (received) for (int i = 0; i < n; i++) received.Enqueue(buffer[i]);
                    DataReceived?.Invoke(this, new SerialDataReceivedEventArgs(SerialData.Chars));
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Returns at once with only the bytes the reader thread has buffered, zero when none have
        /// come, and ignores any timeout, whereas RJCP's SerialPortStream.Read waits up to
        /// ReadTimeout for at least one byte.
        /// </summary>
        public int Read(byte[] buffer, int offset, int count)
        {
            lock (received)
            {
                int n = Math.Min(count, received.Count);
                for (int i = 0; i < n; i++) buffer[offset + i] = received.Dequeue();
                return n;
            }
        }

        public void Close()
        {
            if (!open) return;
            open = false;
            if (port.IsOpen) port.Close(); else stream?.Dispose();
        }

        public void Dispose()
        {
            Close();
            port.Dispose();
        }
    }
}
