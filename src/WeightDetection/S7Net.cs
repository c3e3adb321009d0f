/*
 * Wraps one S7 PLC connection. Connecting and every typed read run on a thread-pool task. The
 * connection state is cached in connected, and ConnectionStatusChanged fires only when that state
 * flips, from ConnectAsync, a failed read or Dispose. Read failures are rethrown after the state
 * is refreshed.
 */
using System;
using System.Threading.Tasks;
using S7.Net;

namespace WeightDetection
{
    /// <summary>
    /// 切割机PLC客户端：卡盘状态、卡盘运动状态、面料条码
    /// </summary>
    public class S7Net : IDisposable
    {
        // PLC地址（全部在此处定义）
        private const string Axis1ChuckOpenAddress = "DB1.DBX0.0";   // 轴1卡盘打开
        private const string Axis2ChuckOpenAddress = "DB1.DBX0.1";   // 轴2卡盘打开
        private const string AxisMotionAddress = "DB1.DBW2";         // 卡盘运动状态：1=轴1，2=轴2
        private const string FabricBarcodeAddress = "DB1.STRING4";   // 面料条码

        private readonly Plc plc;
        private bool connected;

        public event EventHandler<bool> ConnectionStatusChanged;

        public S7Net(string ip)
        {
            plc = new Plc(ip);
        }

        public bool IsConnected()
        {
            return plc.IsConnected;
        }

        public Task<bool> ConnectAsync()
        {
            return Task.Run(() =>
            {
                try
                {
                    plc.Open();
                }
                catch (Exception ex)
                {
                    PublicClass.WriteLog("PLC", "PLC连接失败: " + ex.Message);
                }
                SetConnected(plc.IsConnected);
                // An Open failure is logged, not thrown: the task simply returns false.
                return connected;
            });
        }

        public Task<bool> ReconnectAsync()
        {
            plc.Close();
            return ConnectAsync();
        }

        /// <summary>Item1 = 卡盘打开，Item2 = 读取成功</summary>
        public Task<(bool Open, bool Read)> ReadAxis1ChuckStatusAsync()
        {
            // The Read flag is always true when a value comes back, because a failed read throws
            // instead of returning false.
            return ReadAsync(() => ((bool)plc.Read(Axis1ChuckOpenAddress), true));
        }

        /// <summary>Item1 = 卡盘打开，Item2 = 读取成功</summary>
        public Task<(bool Open, bool Read)> ReadAxis2ChuckStatusAsync()
        {
            return ReadAsync(() => ((bool)plc.Read(Axis2ChuckOpenAddress), true));
        }

        /// <summary>1 = 轴1，2 = 轴2</summary>
        public Task<int> ReadAxisMotionStatusAsync()
        {
            return ReadAsync(() => (int)plc.Read(AxisMotionAddress));
        }

        public Task<string> ReadFabricBarcodeAsync()
        {
            // Trim strips surrounding whitespace from the string read.
            return ReadAsync(() => ((string)plc.Read(FabricBarcodeAddress)).Trim());
        }

        private Task<T> ReadAsync<T>(Func<T> read)
        {
            return Task.Run(() =>
            {
                try
                {
                    return read();
                }
                catch (Exception)
                {
                    // Refreshing here lets a lost connection raise ConnectionStatusChanged before
                    // the exception reaches the awaiting caller.
                    SetConnected(plc.IsConnected);
                    throw;
                }
            });
        }

        private void SetConnected(bool value)
        {
            // Repeated values are dropped, so subscribers see only changes. On the connect and
            // read paths the event is raised on a thread-pool thread.
            if (connected == value) return;
            connected = value;
            ConnectionStatusChanged?.Invoke(this, value);
        }

        public void Dispose()
        {
            plc.Close();
            // If the PLC was never connected, connected is already false, so no event fires.
            SetConnected(false);
        }
    }
}
