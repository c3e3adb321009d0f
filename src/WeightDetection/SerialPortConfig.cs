/*
 * Plain settings holder that ParseSerialConfig fills and OpenSerialPort copies onto a
 * SerialPortStream.
 */
using RJCP.IO.Ports;

namespace WeightDetection
{
    public class SerialPortConfig
    {
        public string PortName { get; set; }
        public int BaudRate { get; set; }
        public int DataBits { get; set; }
        public Parity Parity { get; set; }
        public StopBits StopBits { get; set; }
    }
}
