/*
 * Runs a touch-screen form in one of three modes chosen by the constructor string: "bangdin" shows
 * shelf binding, "tuiliao" shows return binding, and "task" shows backflush scanning plus the bind
 * and return lists. Scanner bytes arrive on a serial port and are cut into barcodes at CR or LF.
 * Each barcode is marshalled to the UI thread, where HandleBarcode routes it by the selected tab.
 * Completed binds, returns and backflush scans are posted to MesApiUrl endpoints and count as done
 * only when the reply code is "0". A Windows Forms timer reloads the pending lists, and the
 * last*Count fields compare each reload with the one before to raise NotifyNewData.
 * PublicClass.dataEntity must be loaded first, since almost every method reads settings from it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;
using RJCP.IO.Ports;

namespace WeightDetection
{
    public partial class frmBindShelf : Form
    {
        /// <summary>
        /// Open scanner port, or null when opening failed or after FormClosing has run;
        /// Barcode_DataReceived checks it before every read.
        /// </summary>
        private SerialPortStream barcodePort;
        /// <summary>
        /// Error text that Commons.OpenSerialPort fills through its out parameter; it is shown in
        /// lblScanStatus when the port stays closed.
        /// </summary>
        private string barcodeError;
        /// <summary>
        /// Column indexes of dgvBoxList, which must follow the designer order ColBarcode, ColTime,
        /// ColAction, or the delete test in dgvBoxList_CellContentClick reads the wrong cell.
        /// </summary>
        private const int COL_BOX_BARCODE = 0;
        private const int COL_BOX_TIME = 1;
        private const int COL_BOX_DELETE = 2;
        /// <summary>
        /// Column indexes of dgvReturnBoxList, matching ColReturnBoxBarcode, ColReturnBoxQty,
        /// ColReturnBoxTime and ColReturnBoxAction in that order.
        /// </summary>
        private const int COL_RET_BARCODE = 0;
        private const int COL_RET_QTY = 1;
        private const int COL_RET_TIME = 2;
        private const int COL_RET_DELETE = 3;
        /// <summary>
        /// Column indexes of dgvTaskList in designer order ColCheck through ColDelete; LoadTaskList
        /// adds row values in the same order.
        /// </summary>
        private const int COL_CHECK = 0;        // list1 复选框列
        private const int COL_TASKNO = 1;
        private const int COL_LINE = 2;
        private const int COL_MATERIAL = 3;
        private const int COL_QTY = 4;
        private const int COL_DELETE = 5;
        /// <summary>
        /// Shared by dgvBindList and dgvBindList2, which have the same five-column layout, so both
        /// loaders and both click handlers use these indexes.
        /// </summary>
        private const int COL_BIND_CHECK = 0;   // 绑定列表复选框列
        private const int COL_BIND_SHELF = 1;
        private const int COL_BIND_LINE = 2;
        private const int COL_BIND_COUNT = 3;
        private const int COL_BIND_TIME = 4;

        /// <summary>
        /// How long every Sunny.UI tip stays visible, in milliseconds.
        /// </summary>
        private const int TipDurationMs = 3000;
        /// <summary>
        /// Created in InitRefreshTimer and disposed in FormClosing; it stays null if Load throws
        /// before reaching InitRefreshTimer.
        /// </summary>
        private System.Windows.Forms.Timer refreshTimer;
        /// <summary>
        /// Set while NotifyNewData runs. The info dialog it opens is modal and keeps pumping
        /// messages, so a timer tick can reach NotifyNewData again; this flag drops that nested
        /// alert instead of stacking dialogs.
        /// </summary>
        private bool isNotifyingNewData;

        /// <summary>
        /// Win32 call used only by NotifyNewData to flash the window caption and taskbar button.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("user32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        private static extern bool FlashWindowEx(ref FLASHWINFO pwfi);

        /// <summary>
        /// Sequential layout so the struct matches the native FLASHWINFO that FlashWindowEx reads.
        /// </summary>
        [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)]
        private struct FLASHWINFO
        {
            public uint cbSize;
            public IntPtr hwnd;
            public uint dwFlags;
            public uint uCount;
            public uint dwTimeout;
        }
        /// <summary>
        /// FLASHW_ALL flashes both caption and taskbar button; FLASHW_TIMERNOFG keeps flashing
        /// until the window comes to the foreground.
        /// </summary>
        private const uint FLASHW_ALL = 0x00000003;
        private const uint FLASHW_TIMERNOFG = 0x0000000C;

        /// <summary>
        /// The parameterless constructor opens the form in "bangdin" mode.
        /// </summary>
        public frmBindShelf() : this("bangdin") { }

        /// <summary>
        /// Task number sent with every bind, return and backflush post. It stays empty until
        /// GenerateTaskNo succeeds or Enter is pressed in txtTaskNo, and ProcessScan refuses to
        /// post while it is empty.
        /// </summary>
        private string currentTaskNo = "";
        /// <summary>
        /// Product line last chosen in either product line combo; GetBindProductLine prefers it
        /// over the stored BindProductLine setting.
        /// </summary>
        private string currentProductLine = "";
        /// <summary>
        /// Maps a dgvTaskList row index to the server id of that task. LoadTaskList rebuilds it and
        /// the delete handler re-keys it, so it matches the grid only while rows keep their
        /// positions.
        /// </summary>
        private Dictionary<int, int> taskIdMap = new Dictionary<int, int>();
        /// <summary>
        /// Any value other than "tuiliao" or "task" takes the "bangdin" branch in every mode switch
        /// below.
        /// </summary>
        private string startupMode = "bangdin";
        /// <summary>
        /// Holds serial text not yet ended by CR or LF, carried over between DataReceived calls.
        /// </summary>
        private System.Text.StringBuilder barcodeBuffer = new System.Text.StringBuilder();
        /// <summary>
        /// Row counts from the previous successful load of each list. A value of -1 means no load
        /// has succeeded yet, so the first load only records a baseline and raises no alert.
        /// </summary>
        private int lastTaskCount = -1;
        private int lastBindCount = -1;
        private int lastReturnCount = -1;

        public frmBindShelf(string mode)
        {
            // Lower-casing lets "TASK" or "Task" select the same branch as "task".
            startupMode = mode.ToLower();
            InitializeComponent();
        }

        private void frmBindShelf_Load(object sender, EventArgs e)
        {
            try
            {
                // Runs first because the port, timer, tabs and loaders below all read
                // PublicClass.dataEntity.
                PublicClass.getDataEntity();
                InitBarcodePort();
                // Tabs are rebuilt before any list loads. SetupTabsByMode keeps its own tab-change
                // handler detached, so rebuilding triggers no extra loads here.
                SetupTabsByMode();
                UpdateProductLineUi();
                // Each mode loads only the lists whose tabs it shows; "tuiliao" skips the bind and
                // backflush lists.
                if (startupMode == "tuiliao")
                {
                    LoadBindProductLineList();
                    LoadReturnList();
                }
                else if (startupMode == "task")
                {
                    LoadBindProductLineList();
                    LoadBindList();
                    LoadTaskList();
                    LoadReturnList();
                }
                else
                {
                    LoadBindProductLineList();
                    LoadBindList();
                    LoadTaskList();
                }
                // Sizes the bind box list even in modes where its tab is hidden;
                // AdjustBoxListHeight depends only on control positions.
                AdjustBoxListHeight();
                // The timer starts last, so if any step above throws, the catch shows the error
                // and no automatic refresh runs.
                InitRefreshTimer();
            }
            catch (Exception ex)
            {
                ShowErrorTip("初始化失败: " + ex.Message);
            }
        }

        /// <summary>
        /// Runs after the window is visible, so the focus calls below take effect.
        /// </summary>
        private async void frmBindShelf_Shown(object sender, EventArgs e)
        {
            if (startupMode == "task")
            {
                // In "task" mode a fresh task number is requested before the scan box gets focus.
                await GenerateTaskNo();
                txtScanBarcode.Focus();
            }
            else if (startupMode == "tuiliao")
            {
                LoadBindProductLineList();
                // Focus plus SelectAll lets the next scan overwrite any leftover shelf number.
                if (txtReturnShelfNo != null)
                {
                    txtReturnShelfNo.Focus();
                    txtReturnShelfNo.SelectAll();
                }
            }
            else
            {
                LoadBindProductLineList();
                txtShelfNo.Focus();
                txtShelfNo.SelectAll();
            }
        }

        private void frmBindShelf_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The timer is stopped before the port is closed, so no tick starts a reload while the
            // form is tearing down.
            if (refreshTimer != null)
            {
                refreshTimer.Stop();
                refreshTimer.Dispose();
                refreshTimer = null;
            }
            if (barcodePort != null)
            {
                // The handler is detached before Close, so a late DataReceived does not Invoke
                // onto a closing form.
                barcodePort.DataReceived -= Barcode_DataReceived;
                if (barcodePort.IsOpen) barcodePort.Close();
                barcodePort.Dispose();
                barcodePort = null;
            }
            // Drops any partial barcode left in the buffer.
            barcodeBuffer?.Clear();
        }

        private void InitRefreshTimer()
        {
            // The setting is in seconds; zero or negative falls back to 30, which gives an
            // Interval of 30000 ms.
            int interval = PublicClass.dataEntity.RefreshInterval;
            if (interval <= 0) interval = 30;
            // A Windows Forms timer ticks on the UI thread, so the loaders it calls can touch the
            // grids directly.
            refreshTimer = new System.Windows.Forms.Timer();
            refreshTimer.Interval = interval * 1000;
            refreshTimer.Tick += RefreshTimer_Tick;
            refreshTimer.Start();
            PublicClass.WriteLog("INFO", $"自动刷新已启动，间隔 {interval} 秒，模式: {startupMode}");
        }

        private void RefreshTimer_Tick(object sender, EventArgs e)
        {
            // Reloads the same lists that Load loads for each mode. This keeps the last*Count
            // baselines current and lets new entries trigger NotifyNewData.
            if (startupMode == "tuiliao")
            {
                LoadReturnList();
            }
            else if (startupMode == "task")
            {
                LoadBindList();
                LoadTaskList();
                LoadReturnList();
            }
            else
            {
                LoadBindList();
                LoadTaskList();
            }
        }

        private void NotifyNewData(string message)
        {
            // Re-entrancy guard, see isNotifyingNewData; the finally below clears it even if the
            // dialog or the flash throws.
            if (isNotifyingNewData) return;
            isNotifyingNewData = true;
            try
            {
                // Only "bangdin" mode gets the sound, blocking dialog and window flash; the other
                // modes show a short tip that does not wait for the user.
                if (startupMode == "bangdin")
                {
                    System.Media.SystemSounds.Asterisk.Play();
                    // The dialog is modal, so FlashWindowEx below runs only after the user closes
                    // it.
                    Sunny.UI.FormEx.ShowInfoDialog(this, message, true);
                    FLASHWINFO fInfo = new FLASHWINFO();
                    // cbSize must hold the marshalled size of the struct, or FlashWindowEx does
                    // not accept it.
                    fInfo.cbSize = (uint)System.Runtime.InteropServices.Marshal.SizeOf(fInfo);
                    fInfo.hwnd = this.Handle;
                    fInfo.dwFlags = FLASHW_ALL | FLASHW_TIMERNOFG;
                    fInfo.uCount = 5;
                    // A dwTimeout of 0 makes Windows use the default cursor blink rate for the
                    // flash.
                    fInfo.dwTimeout = 0;
                    FlashWindowEx(ref fInfo);
                }
                else
                {
                    ShowSuccessTip(message);
                }
                PublicClass.WriteLog("INFO", "新数据提醒: " + message);
            }
            finally
            {
                isNotifyingNewData = false;
            }
        }

        private void InitBarcodePort()
        {
            try
            {
                // An empty port name falls back to COM3 and an empty setting string to
                // "9600,n,8,1"; the same default string is also passed to ParseSerialConfig.
                string comName = PublicClass.dataEntity.BARCODECOM;
                if (string.IsNullOrWhiteSpace(comName)) comName = "COM3";
                string setStr = PublicClass.dataEntity.BARCODEInputSet;
                if (string.IsNullOrWhiteSpace(setStr)) setStr = "9600,n,8,1";

                var config = Commons.ParseSerialConfig(comName, setStr, "9600,n,8,1");
                // Returns null on failure and fills barcodeError; Barcode_DataReceived is attached
                // as the data handler.
                barcodePort = Commons.OpenSerialPort(config, Barcode_DataReceived, out barcodeError);

                // The status label turns green when the port is open and red with the error text
                // otherwise. Load carries on either way, and keyboard entry still works.
                if (barcodePort != null)
                {
                    lblScanStatus.Text = $"  扫码枪: 已连接({comName})";
                    lblScanStatus.ForeColor = Color.FromArgb(39, 174, 96);
                    PublicClass.WriteLog("INFO", $"扫码枪串口已打开: {comName} {setStr}");
                }
                else
                {
                    lblScanStatus.Text = $"  扫码枪: 未连接({comName} {barcodeError})";
                    lblScanStatus.ForeColor = Color.Red;
                    PublicClass.WriteLog("ERROR", $"扫码枪串口打开失败: {comName} {barcodeError}");
                }
            }
            catch (Exception ex)
            {
                // Exceptions are caught here, logged and shown, so a scanner problem never aborts
                // Load.
                lblScanStatus.Text = "  扫码枪: 初始化失败";
                lblScanStatus.ForeColor = Color.Red;
                PublicClass.WriteLog("ERROR", "回充页面串口初始化失败: " + ex.Message);
            }
        }

        private void Barcode_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            try
            {
                // Runs off the UI thread, which is why results go through Invoke below. It returns
                // early if FormClosing has closed or nulled the port.
                if (barcodePort == null || !barcodePort.IsOpen) return;
                // Reads exactly what is buffered. One scan may arrive split across several calls,
                // so the text is appended to barcodeBuffer until a terminator shows up.
                int bytesToRead = barcodePort.BytesToRead;
                if (bytesToRead == 0) return;

                byte[] buffer = new byte[bytesToRead];
                barcodePort.Read(buffer, 0, bytesToRead);
                // ASCII decoding turns any byte above 127 into '?'.
                string data = System.Text.Encoding.ASCII.GetString(buffer);

                barcodeBuffer.Append(data);
                string current = barcodeBuffer.ToString();

                // A barcode ends at whichever of CR or LF comes first. Each pass of the loop takes
                // one barcode, so two scans read in the same call are both handled.
                int pos = current.IndexOf('\r');
                int posLF = current.IndexOf('\n');

                while (pos >= 0 || posLF >= 0)
                {
                    // Example: buffer "AB12\r\nCD" gives pos 4 and posLF 5, so firstEnd is 4 and
                    // the barcode is "AB12".
                    int firstEnd = -1;
                    if (pos >= 0 && posLF >= 0) firstEnd = Math.Min(pos, posLF);
                    else if (pos >= 0) firstEnd = pos;
                    else firstEnd = posLF;

                    string barcode = current.Substring(0, firstEnd).Trim();

                    // Skips the whole run of CR and LF after the barcode, so a CRLF pair is not
                    // read as an empty second scan. In the example skip moves from 5 to 6, leaving
                    // "CD".
                    int skip = firstEnd + 1;
                    while (skip < current.Length && (current[skip] == '\r' || current[skip] == '\n'))
                        skip++;

                    // The buffer keeps only the text after the terminators, where it waits for the
                    // next pass or, without a terminator, the next DataReceived call.
                    barcodeBuffer.Clear();
                    if (skip < current.Length)
                        barcodeBuffer.Append(current.Substring(skip));

                    // Trim can leave nothing, for example spaces before CR, and empty barcodes are
                    // dropped.
                    if (!string.IsNullOrEmpty(barcode))
                    {
                        // Invoke blocks this thread until HandleBarcode finishes on the UI thread,
                        // so scans are handled in arrival order.
                        this.Invoke(new Action(() => HandleBarcode(barcode)));
                    }
                    current = barcodeBuffer.ToString();
                    pos = current.IndexOf('\r');
                    posLF = current.IndexOf('\n');
                }
                if (barcodeBuffer.Length > 200)
                {
                    // With no terminator after more than 200 characters, the whole buffer is taken
                    // as one barcode, so the buffer cannot grow without limit.
                    string barcode = barcodeBuffer.ToString().Trim();
                    barcodeBuffer.Clear();
                    if (!string.IsNullOrEmpty(barcode))
                    {
                        this.Invoke(new Action(() => HandleBarcode(barcode)));
                    }
                }
            }
            catch (ObjectDisposedException) { }
            catch (Exception ex)
            {
                // ObjectDisposedException, which a read during disposal can raise, is swallowed
                // above; any other error is only logged.
                PublicClass.WriteLog("ERROR", $"扫码数据接收异常: {ex.Message}");
            }
        }

        private void HandleBarcode(string barcode)
        {
            // Routes by the selected tab, so a scan goes to whichever entry page is showing; the
            // list tabs ignore scans.
            if (tabControl1.SelectedTab == tabPage4)
            {
                // The scan tab is added only in "task" mode. The barcode is shown in the box and
                // posted at once.
                txtScanBarcode.Text = barcode;
                txtScanBarcode.Focus();
                ProcessScan(barcode);
            }
            else if (tabControl1.SelectedTab == tabPage1)
            {
                // While the shelf box has focus, the scan becomes the shelf number and focus moves
                // on, so the next scan is taken as a box barcode.
                if (txtShelfNo.Focused)
                {
                    txtShelfNo.Text = barcode;
                    txtBoxBarcode.Focus();
                }
                else
                {
                    AddBindBoxBarcode(barcode);
                }
            }
            else if (tabControl1.SelectedTab == tabPageReturn)
            {
                // Same pattern on the return tab, but focus moves to the quantity box, because
                // AddReturnBoxBarcode needs a quantity before any box.
                if (txtReturnShelfNo != null && txtReturnShelfNo.Focused)
                {
                    txtReturnShelfNo.Text = barcode;
                    txtReturnQty.Focus();
                }
                else
                {
                    AddReturnBoxBarcode(barcode);
                }
            }
        }

        private void txtShelfNo_KeyDown(object sender, KeyEventArgs e)
        {
            // SuppressKeyPress stops Enter from beeping in a single-line box; Enter only moves on
            // to the box barcode field.
            if (e.KeyCode == Keys.Return)
            {
                e.SuppressKeyPress = true;
                txtBoxBarcode.Focus();
            }
        }

        private void txtReturnQty_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Return) return;
            e.SuppressKeyPress = true;
            double qty;
            // Enter is refused until the quantity is a positive number, and the cursor stays in
            // the quantity box.
            if (!TryGetReturnQty(out qty))
            {
                ShowWarningTip("请先输入有效的退回数量");
                txtReturnQty.Focus();
                return;
            }
            txtReturnBoxBarcode.Focus();
        }

        private void txtReturnShelfNo_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Return) return;
            e.SuppressKeyPress = true;
            txtReturnQty.Focus();
        }

        private void txtBoxBarcode_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                // Keyboard entry path; scanner input reaches AddBindBoxBarcode through
                // HandleBarcode instead.
                string barcode = txtBoxBarcode.Text.Trim();
                if (!string.IsNullOrEmpty(barcode))
                    AddBindBoxBarcode(barcode);
            }
        }

        private void txtReturnBoxBarcode_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                string barcode = txtReturnBoxBarcode.Text.Trim();
                if (!string.IsNullOrEmpty(barcode)) AddReturnBoxBarcode(barcode);
            }
        }

        private bool TryGetReturnQty(out double qty)
        {
            // Succeeds only for text that parses as a double above zero in the current culture.
            // For example "2.5" gives 2.5, while "0", "-1", "" or "abc" return false.
            qty = 0;
            if (txtReturnQty == null) return false;
            string text = txtReturnQty.Text.Trim();
            if (string.IsNullOrEmpty(text)) return false;
            return double.TryParse(text, out qty) && qty > 0;
        }

        private void AddBindBoxBarcode(string boxBarcode)
        {
            // Row values follow COL_BOX_*: the barcode, the scan time as HH:mm:ss and the delete
            // text; the delete cell is coloured red.
            int rowIndex = dgvBoxList.Rows.Add(new object[] { boxBarcode, DateTime.Now.ToString("HH:mm:ss"), "删除" });
            dgvBoxList.Rows[rowIndex].Cells[COL_BOX_DELETE].Style.ForeColor = Color.FromArgb(231, 76, 60);
            txtBoxBarcode.Clear();
            txtBoxBarcode.Focus();
            // The status line shows the running box count.
            lblStatus.Text = $"  扫码枪: 已连接  |  已扫描: {dgvBoxList.Rows.Count} 盒";
        }

        private void AddReturnBoxBarcode(string boxBarcode)
        {
            double qty;
            // A quantity must be entered before each box. It is read here, stored on the row and
            // then cleared, so every box carries its own quantity.
            if (!TryGetReturnQty(out qty))
            {
                ShowWarningTip("请先输入退回数量，再扫描");
                txtReturnQty.Focus();
                return;
            }
            // The quantity is stored as text from double.ToString, so 2.5 becomes "2.5";
            // btnCompleteReturn parses it back.
            string qtyText = qty.ToString();
            // The duplicate check ignores case, so "ab1" and "AB1" count as the same box. On a
            // duplicate the entered quantity is kept for the next box.
            foreach (DataGridViewRow row in dgvReturnBoxList.Rows)
            {
                string existing = row.Cells[COL_RET_BARCODE].Value?.ToString() ?? "";
                if (string.Equals(existing, boxBarcode, StringComparison.OrdinalIgnoreCase))
                {
                    ShowWarningTip("条码 " + boxBarcode + " 已在列表中");
                    txtReturnBoxBarcode.Clear();
                    txtReturnQty.Focus();
                    return;
                }
            }
            int rowIndex = dgvReturnBoxList.Rows.Add(new object[] { boxBarcode, qtyText, DateTime.Now.ToString("HH:mm:ss"), "删除" });
            dgvReturnBoxList.Rows[rowIndex].Cells[COL_RET_DELETE].Style.ForeColor = Color.FromArgb(231, 76, 60);
            txtReturnBoxBarcode.Clear();
            // The quantity is cleared after each box and focus returns to it, which enforces one
            // quantity per box.
            txtReturnQty.Clear();
            txtReturnQty.Focus();
            lblReturnStatus.Text = $"  扫码枪: 已连接  |  已扫描: {dgvReturnBoxList.Rows.Count} 盒";
        }

        private void dgvBoxList_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Only the delete column reacts; header clicks arrive with RowIndex -1.
            if (e.RowIndex < 0 || e.ColumnIndex != COL_BOX_DELETE) return;
            string barcode = dgvBoxList.Rows[e.RowIndex].Cells[COL_BOX_BARCODE].Value?.ToString() ?? "";
            if (string.IsNullOrEmpty(barcode)) return;
            // Removal needs a Yes in the confirm dialog. The row is removed only from the grid,
            // and no request is sent.
            var r = MessageBox.Show($"确定删除 {barcode} 吗？", "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (r != DialogResult.Yes) return;
            dgvBoxList.Rows.RemoveAt(e.RowIndex);
            lblStatus.Text = $"  扫码枪: 已连接  |  已扫描: {dgvBoxList.Rows.Count} 盒";
            ShowSuccessTip("已删除");
        }

        private void dgvReturnBoxList_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Same confirm-then-remove flow for the return list; the stored quantity leaves with
            // the row.
            if (e.RowIndex < 0 || e.ColumnIndex != COL_RET_DELETE) return;
            string barcode = dgvReturnBoxList.Rows[e.RowIndex].Cells[COL_RET_BARCODE].Value?.ToString() ?? "";
            if (string.IsNullOrEmpty(barcode)) return;
            var r = MessageBox.Show($"确定删除 {barcode} 吗？", "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (r != DialogResult.Yes) return;
            dgvReturnBoxList.Rows.RemoveAt(e.RowIndex);
            lblReturnStatus.Text = $"  扫码枪: 已连接  |  已扫描: {dgvReturnBoxList.Rows.Count} 盒";
            ShowSuccessTip("已删除");
        }

        private async void btnCompleteBind_Click(object sender, EventArgs e)
        {
            // Checks run in the order shelf number, box list, product line. The first failure
            // shows a tip, focuses the field and stops.
            string shelfNo = txtShelfNo.Text.Trim();
            if (string.IsNullOrEmpty(shelfNo))
            {
                ShowWarningTip("请输入料架号");
                txtShelfNo.Focus();
                return;
            }
            if (dgvBoxList.Rows.Count == 0)
            {
                ShowWarningTip("请先扫描盒子条码");
                txtBoxBarcode.Focus();
                return;
            }
            // The product line comes from the combo here, not from the ProductLine setting that
            // ProcessScan uses.
            string productLine = cboProductLine.SelectedItem?.ToString()?.Trim() ?? "";
            if (string.IsNullOrEmpty(productLine))
            {
                ShowWarningTip("请选择产线号");
                cboProductLine.Focus();
                return;
            }

            // Boxes are joined with commas, so rows B1 and B2 give "B1,B2".
            List<string> boxes = new List<string>();
            foreach (DataGridViewRow row in dgvBoxList.Rows)
            {
                if (row.Cells[COL_BOX_BARCODE].Value != null)
                    boxes.Add(row.Cells[COL_BOX_BARCODE].Value.ToString());
            }
            string boxList = string.Join(",", boxes);

            // currentTaskNo is sent as it is; it stays empty unless a task number was generated or
            // typed in this session.
            var postData = new System.Collections.Specialized.NameValueCollection
            {
                { "taskNo", currentTaskNo },
                { "boxList", boxList },
                { "productLine", productLine },
                { "shelfNo", shelfNo }
            };

            lblScanStatus.Text = "  正在提交绑定...";
            lblScanStatus.ForeColor = Color.Gray;

            try
            {
                // Reply code "0" means success. Any other code, or a null reply, is shown with its
                // msg or a generic text.
                var apiResult = await PublicClass.AsyncRequestWebAPI(postData, PublicClass.dataEntity.MesApiUrl + "/mes/saveBind");

                if (apiResult != null && apiResult.code == "0")
                {
                    ShowSuccessTip($"绑定成功！料架: {shelfNo}，共 {boxes.Count} 盒");
                    // On success the scanned boxes and shelf number are cleared, and the bind list
                    // is reloaded, which also updates lastBindCount.
                    dgvBoxList.Rows.Clear();
                    txtShelfNo.Clear();
                    lblScanStatus.Text = "  扫码枪: 已连接";
                    lblScanStatus.ForeColor = Color.Green;
                    lblStatus.Text = "  扫码枪: 已连接  |  已扫描: 0 盒";
                    LoadBindList();
                }
                else
                {
                    string errMsg = apiResult?.msg ?? "未知错误";
                    ShowErrorTip("绑定失败: " + errMsg);
                    lblScanStatus.Text = "  绑定失败: " + errMsg;
                    lblScanStatus.ForeColor = Color.Red;
                }
            }
            catch (Exception ex)
            {
                // An exception leaves the box list and shelf number in place, so the submit can be
                // repeated.
                ShowErrorTip("绑定异常: " + ex.Message);
                lblScanStatus.Text = "  绑定失败";
                lblScanStatus.ForeColor = Color.Red;
            }
        }

        private async void btnCompleteReturn_Click(object sender, EventArgs e)
        {
            string shelfNo = txtReturnShelfNo.Text.Trim();
            if (string.IsNullOrEmpty(shelfNo))
            {
                ShowWarningTip("请输入料架号");
                txtReturnShelfNo.Focus();
                return;
            }
            // An empty list sends focus to the quantity box, because each return scan starts with
            // a quantity.
            if (dgvReturnBoxList.Rows.Count == 0)
            {
                ShowWarningTip("请先扫描盒子条码");
                txtReturnQty.Focus();
                return;
            }
            string productLine = cboReturnProductLine.SelectedItem?.ToString()?.Trim() ?? "";
            if (string.IsNullOrEmpty(productLine))
            {
                ShowWarningTip("请选择产线号");
                cboReturnProductLine.Focus();
                return;
            }
            // A return reason is required; SetupTabsByMode preselects the first reason when none
            // is chosen.
            string returnReason = cboReturnReason.SelectedItem?.ToString()?.Trim() ?? "";
            if (string.IsNullOrEmpty(returnReason))
            {
                ShowWarningTip("请选择退回原因");
                cboReturnReason.Focus();
                return;
            }

            // boxes and qtyList stay index-aligned with one quantity per box, and they are sent as
            // parallel comma lists.
            List<string> boxes = new List<string>();
            List<string> qtyList = new List<string>();
            foreach (DataGridViewRow row in dgvReturnBoxList.Rows)
            {
                if (row.Cells[COL_RET_BARCODE].Value == null) continue;
                boxes.Add(row.Cells[COL_RET_BARCODE].Value.ToString());
                string qty = row.Cells[COL_RET_QTY].Value?.ToString()?.Trim() ?? "";
                double qv;
                // Any row with a missing or non-positive quantity aborts the whole submit before
                // anything is posted.
                if (string.IsNullOrEmpty(qty) || !double.TryParse(qty, out qv) || qv <= 0)
                {
                    ShowWarningTip($"条码 {row.Cells[COL_RET_BARCODE].Value} 退回数量无效");
                    return;
                }
                qtyList.Add(qty);
            }

            // Sum of the quantities for the remark; "2.5" and "3" give 5.5. Every entry already
            // passed TryParse above, so double.Parse does not fail here.
            double totalQty = 0;
            foreach (var q in qtyList) totalQty += double.Parse(q);

            // The shelf number is sent as returnNo, and the remark packs the time, line, reason
            // and total into one string.
            var postData = new System.Collections.Specialized.NameValueCollection
            {
                { "taskNo", currentTaskNo },
                { "boxList", string.Join(",", boxes) },
                { "productLine", productLine },
                { "returnNo", shelfNo },
                { "remark", $"{DateTime.Now:yyyy-MM-dd HH:mm} {productLine} {returnReason} 合计{totalQty}" },
                { "oncountList", string.Join(",", qtyList) }
            };

            lblScanStatus.Text = "  正在提交退回...";
            lblScanStatus.ForeColor = Color.Gray;

            try
            {
                // Same success rule as binding: only code "0" clears the form and reloads the
                // return list.
                var apiResult = await PublicClass.AsyncRequestWebAPI(postData, PublicClass.dataEntity.MesApiUrl + "/mes/saveReturn");

                if (apiResult != null && apiResult.code == "0")
                {
                    ShowSuccessTip($"退回成功！料架: {shelfNo}，共 {boxes.Count} 盒");
                    dgvReturnBoxList.Rows.Clear();
                    txtReturnShelfNo.Clear();
                    txtReturnQty.Clear();
                    lblScanStatus.Text = "  扫码枪: 已连接";
                    lblScanStatus.ForeColor = Color.Green;
                    lblReturnStatus.Text = "  扫码枪: 已连接  |  已扫描: 0 盒";
                    LoadReturnList();
                }
                else
                {
                    string errMsg = apiResult?.msg ?? "未知错误";
                    ShowErrorTip("退回失败: " + errMsg);
                    lblScanStatus.Text = "  退回失败: " + errMsg;
                    lblScanStatus.ForeColor = Color.Red;
                }
            }
            catch (Exception ex)
            {
                ShowErrorTip("退回异常: " + ex.Message);
                lblScanStatus.Text = "  退回失败";
                lblScanStatus.ForeColor = Color.Red;
            }
        }

        private void btnCallAGV_Click(object sender, EventArgs e)
        {
            // Shows a tip with the shelf number from the bind tab and sends no request; the button
            // starts disabled in the designer.
            ShowSuccessTip("AGV 正在前往料架 " + txtShelfNo.Text);
        }

        private void btnCallAGVReturn_Click(object sender, EventArgs e)
        {
            // The null-conditional keeps the tip from throwing if the box is null; otherwise this
            // matches btnCallAGV_Click.
            ShowSuccessTip("AGV 正在前往料架 " + txtReturnShelfNo?.Text);
        }

        private async void lblTaskNo_Click(object sender, EventArgs e)
        {
            // Clicking the label requests a new task number, which replaces whatever is in
            // txtTaskNo.
            await GenerateTaskNo();
        }

        private void txtTaskNo_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                // A typed task number is trimmed and upper-cased, then written back so the box
                // shows the value that will be sent.
                currentTaskNo = txtTaskNo.Text.Trim().ToUpper();
                txtTaskNo.Text = currentTaskNo;
                LoadTaskList();
                txtScanBarcode.Focus();
            }
        }

        private async Task GenerateTaskNo()
        {
            try
            {
                // Asks the service for the next sequence under the code name TK.
                string url = PublicClass.dataEntity.MesApiUrl + "/touch/nextCode?codename=TK";
                var result = await PublicClass.AsyncRequestWebAPI(null, url);
                // Only a reply with code "0" and data changes the task number; anything else
                // leaves the previous one in place without a message.
                if (result != null && result.code == "0" && result.data != null)
                {
                    string seq = result.data.ToString();
                    string dateStr = DateTime.Now.ToString("yyMMdd");
                    // The task number is "TK", then the local date as six digits in yyMMdd form,
                    // then the sequence text. A sequence "0005" gives TK, six date digits, then
                    // 0005.
                    currentTaskNo = "TK" + dateStr + seq;
                    txtTaskNo.Text = currentTaskNo;
                    LoadTaskList();
                }
            }
            catch (Exception ex)
            {
                lblScanStatus.Text = "  生成任务号失败: " + ex.Message;
                lblScanStatus.ForeColor = Color.Red;
                ShowErrorTip("生成任务号失败: " + ex.Message);
            }
        }

        private string GetConfigProductLine()
        {
            // The station's ProductLine setting, used to filter the lists and in backflush posts;
            // it is empty if unset.
            return PublicClass.dataEntity.ProductLine?.Trim() ?? "";
        }

        private string GetBindProductLine()
        {
            // The combo choice comes first, then the stored BindProductLine setting; the result is
            // empty if neither is set.
            var line = currentProductLine?.Trim();
            if (!string.IsNullOrEmpty(line)) return line;
            return PublicClass.dataEntity.BindProductLine?.Trim() ?? "";
        }

        private void UpdateProductLineUi()
        {
            // Shows the configured line on the backflush tab, since ProcessScan always posts that
            // value.
            string line = GetConfigProductLine();
            lblConfigProductLine.Text = string.IsNullOrEmpty(line) ? "产线号: " : "产线号: " + line;
        }

        private void tabPage1_Resize(object sender, EventArgs e)
        {
            AdjustBoxListHeight();
        }

        private void tabPageReturn_Resize(object sender, EventArgs e)
        {
            AdjustReturnBoxListHeight();
        }

        private void AdjustBoxListHeight()
        {
            if (dgvBoxList == null || lblStatus == null) return;
            // The grid bottom is kept 8 px above lblStatus. With the designer positions,
            // lblStatus.Top 565 and grid Top 150 give 557 - 150 = 407. Heights of 80 or less are
            // not applied, so the grid never collapses.
            int bottomMargin = lblStatus.Top - 8;
            int newHeight = bottomMargin - dgvBoxList.Top;
            if (newHeight > 80) dgvBoxList.Height = newHeight;
        }

        private void AdjustReturnBoxListHeight()
        {
            if (dgvReturnBoxList == null || lblReturnStatus == null || tabPageReturn == null) return;
            // Return tab controls are placed from the page height. For a 686 px page the buttons
            // go to 635, the status to 595 and the grid height to 587 - 240 = 347. Widths are the
            // page width minus 40, with a minimum of 200.
            int tabH = tabPageReturn.ClientSize.Height;
            // Below 120 px the page is too small or not yet laid out, so nothing moves.
            if (tabH < 120) return;
            btnCompleteReturn.Top = tabH - 51;
            btnCallAGVReturn.Top = tabH - 51;
            lblReturnStatus.Top = tabH - 91;
            int contentWidth = Math.Max(tabPageReturn.ClientSize.Width - 40, 200);
            lblReturnStatus.Width = contentWidth;
            dgvReturnBoxList.Width = contentWidth;
            int bottomMargin = lblReturnStatus.Top - 8;
            int newHeight = bottomMargin - dgvReturnBoxList.Top;
            if (newHeight > 80) dgvReturnBoxList.Height = newHeight;
        }

        private void LoadBindProductLineList()
        {
            // The stored line is read on the UI thread before the background task starts, and it
            // is used to reselect that line after the reload.
            string lastLine = PublicClass.dataEntity?.BindProductLine?.Trim() ?? "";
            // The fetch runs on a thread pool thread so the form stays responsive; results come
            // back through BeginInvoke.
            Task.Run(() =>
            {
                try
                {
                    string json = PublicClass.GetCompanys2Json("3");
                    var names = PublicClass.ParseCompanys2Names(json);
                    this.BeginInvoke(new Action(() => FillProductLineCombo(names, lastLine)));
                }
                catch (Exception ex)
                {
                    PublicClass.WriteLog("ERROR", "加载产线号失败: " + ex.Message);
                    this.BeginInvoke(new Action(() =>
                    {
                        // If the fetch fails but a line was stored, the combos still offer that
                        // single line so work can continue.
                        if (!string.IsNullOrEmpty(lastLine))
                            FillProductLineCombo(new List<string> { lastLine }, lastLine);
                        else
                            ShowErrorTip("加载产线失败: " + ex.Message);
                    }));
                }
            });
        }

        private void FillProductLineCombo(List<string> names, string lastLine)
        {
            // BeginInvoke may run after the form has closed, so a disposed form is skipped.
            if (this.IsDisposed) return;
            FillOneProductLineCombo(cboProductLine, lblProductLineTitle, names, lastLine);
            FillOneProductLineCombo(cboReturnProductLine, lblReturnProductLineTitle, names, lastLine);
        }

        private void FillOneProductLineCombo(ComboBox combo, Label title, List<string> names, string lastLine)
        {
            if (combo == null || combo.IsDisposed) return;
            combo.BeginUpdate();
            // Clearing and refilling resets the selection. Setting SelectedIndex below raises
            // cboProductLine_SelectedIndexChanged, which updates currentProductLine and may store
            // the line.
            combo.Items.Clear();
            int selectIndex = -1;
            foreach (var name in names)
            {
                int idx = combo.Items.Add(name);
                // The match with the stored line ignores case, and the first match wins; with no
                // match the first item is selected. For example, names L1 and L2 with stored "l2"
                // select index 1.
                if (selectIndex < 0 && !string.IsNullOrEmpty(lastLine) &&
                    name.Equals(lastLine, StringComparison.OrdinalIgnoreCase))
                    selectIndex = idx;
            }
            if (combo.Items.Count > 0)
                combo.SelectedIndex = selectIndex >= 0 ? selectIndex : 0;
            combo.EndUpdate();
            // Each fill forces the combo to be visible and enabled and brings it and its title
            // label to the front.
            combo.Visible = true;
            combo.Enabled = true;
            combo.BringToFront();
            title?.BringToFront();
        }

        private void cboProductLine_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Handles both product line combos; the sender tells which one changed.
            if (!(sender is ComboBox combo)) return;
            string line = combo.SelectedItem?.ToString()?.Trim() ?? "";
            // currentProductLine is updated even to empty, and GetBindProductLine then falls back
            // to the stored setting.
            currentProductLine = line;
            if (string.IsNullOrEmpty(line)) return;

            // The setting is changed and updateDataTxt called only when the line really differs,
            // ignoring case, so reselecting the same line stores nothing.
            if (!line.Equals(PublicClass.dataEntity.BindProductLine, StringComparison.OrdinalIgnoreCase))
            {
                PublicClass.dataEntity.BindProductLine = line;
                PublicClass.updateDataTxt();
            }

            // Mirrors the choice into the other combo.
            SyncProductLineSelection(combo, line);
        }

        private void SyncProductLineSelection(ComboBox source, string line)
        {
            // Picks the combo that did not raise the event.
            ComboBox other = (source == cboProductLine) ? cboReturnProductLine : cboProductLine;
            if (other == null || other.IsDisposed || other.Items.Count == 0) return;
            for (int i = 0; i < other.Items.Count; i++)
            {
                if (string.Equals(other.Items[i]?.ToString(), line, StringComparison.OrdinalIgnoreCase))
                {
                    if (other.SelectedIndex != i)
                    {
                        // The handler is detached while the index is set, so the other combo does
                        // not fire back, store the line again or bounce the selection.
                        other.SelectedIndexChanged -= cboProductLine_SelectedIndexChanged;
                        other.SelectedIndex = i;
                        other.SelectedIndexChanged += cboProductLine_SelectedIndexChanged;
                    }
                    // Stops at the first match; if the line is not in the other combo, nothing
                    // changes.
                    return;
                }
            }
        }

        private void txtScanBarcode_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                string barcode = txtScanBarcode.Text.Trim();
                if (!string.IsNullOrEmpty(barcode))
                    ProcessScan(barcode);
            }
        }

        private void btnScan_Click(object sender, EventArgs e)
        {
            // Button path for keyboard entry; an empty box gives an orange status and a warning
            // instead of a post.
            string barcode = txtScanBarcode.Text.Trim();
            if (!string.IsNullOrEmpty(barcode))
                ProcessScan(barcode);
            else
            {
                lblScanStatus.Text = "  请输入物料条形码";
                lblScanStatus.ForeColor = Color.Orange;
                ShowWarningTip("请输入物料条形码");
            }
        }

        private async void ProcessScan(string barcode)
        {
            // A task number and the configured ProductLine are both required, and either missing
            // value stops the scan before any request.
            if (string.IsNullOrEmpty(currentTaskNo))
            {
                lblScanStatus.Text = "  请先输入任务号";
                lblScanStatus.ForeColor = Color.Red;
                ShowWarningTip("请先输入任务号");
                return;
            }

            // Uses the ProductLine setting, not the combo choice that binding and returns use.
            string productLine = GetConfigProductLine();
            if (string.IsNullOrEmpty(productLine))
            {
                lblScanStatus.Text = "  请在 data.txt 配置 ProductLine";
                lblScanStatus.ForeColor = Color.Red;
                ShowWarningTip("请在 data.txt 配置 ProductLine");
                return;
            }

            try
            {
                string url = PublicClass.dataEntity.MesApiUrl + "/mes/saveTask";
                // Each scan posts one unit of the scanned material under the current task number.
                var postData = new System.Collections.Specialized.NameValueCollection
                {
                    { "taskNo", currentTaskNo },
                    { "productLine", productLine },
                    { "material", barcode },
                    { "qty", "1" }
                };
                // callMaterial is added only when the box is checked; otherwise the key is left
                // out of the post.
                if (chkCallMaterial.Checked)
                    postData["callMaterial"] = "1";
                var result = await PublicClass.AsyncRequestWebAPI(postData, url);

                if (result != null && result.code == "0")
                {
                    // Copied before GenerateTaskNo replaces currentTaskNo, so the tip names the
                    // task that was just used.
                    string completedTask = currentTaskNo;
                    lblScanStatus.Text = "  ✓ 已添加: " + barcode;
                    lblScanStatus.ForeColor = Color.FromArgb(39, 174, 96);
                    ShowSuccessTip("回冲成功！任务号: " + completedTask + "，物料: " + barcode);
                    // After a success the list reloads and a new task number is fetched, so each
                    // successful scan gets its own task number.
                    LoadTaskList();
                    await GenerateTaskNo();
                }
                else
                {
                    string errMsg = result?.msg ?? "未知错误";
                    lblScanStatus.Text = "  添加失败: " + errMsg;
                    lblScanStatus.ForeColor = Color.Red;
                    ShowErrorTip("回冲失败: " + errMsg);
                }
            }
            catch (Exception ex)
            {
                lblScanStatus.Text = "  回冲异常: " + ex.Message;
                lblScanStatus.ForeColor = Color.Red;
                ShowErrorTip("回冲异常: " + ex.Message);
            }

            // Runs after success, failure or exception alike, leaving the box empty and focused
            // for the next scan.
            txtScanBarcode.Clear();
            txtScanBarcode.Focus();
        }

        private void btnRefreshTask_Click(object sender, EventArgs e)
        {
            LoadTaskList();
            ShowSuccessTip("回冲列表已刷新");
        }

        private async void LoadTaskList()
        {
            // The map and rows are cleared before the await, so the grid is empty while the
            // request runs and stays empty if it fails.
            taskIdMap.Clear();
            dgvTaskList.Rows.Clear();

            try
            {
                // 只显示当天且未完成(status=0)的数据
                string url = PublicClass.dataEntity.MesApiUrl + "/mes/getTaskList?today=1&status=0";
                var sendData = new System.Collections.Specialized.NameValueCollection { { "1", "1" } };

                ResultResponse apiResult = await PublicClass.AsyncRequestWebAPI(sendData, url);

                if (apiResult != null && apiResult.code == "0" && apiResult.data != null)
                {
                    JArray list = null;
                    // The reply data may be the array itself or an object that wraps it under
                    // "data"; both shapes are accepted.
                    if (apiResult.data is JArray arr)
                    {
                        list = arr;
                    }
                    else if (apiResult.data is JObject obj)
                    {
                        list = obj["data"] as JArray;
                    }

                    if (list != null)
                    {
                        // Cleared again before filling: another load that overlapped this one may
                        // have filled the grid meanwhile, for example the two loads after a
                        // backflush scan, and its rows would otherwise stay twice.
                        taskIdMap.Clear();
                        dgvTaskList.Rows.Clear();
                        foreach (var item in list)
                        {
                            // Missing fields fall back to id 0, qty "1" and status "0".
                            int id = item["id"]?.Value<int>() ?? 0;
                            string taskNo = item["taskno"]?.ToString() ?? "";
                            string productLine = item["productline"]?.ToString() ?? "";
                            string material = item["material"]?.ToString() ?? "";
                            string qty = item["qty"]?.ToString() ?? "1";
                            string status = item["status"]?.ToString() ?? "0";
                            // Status "1" marks a finished task. Such rows get a green bold tick,
                            // grey text and no delete text.
                            bool isDone = status == "1";

                            string checkText = isDone ? "✓" : "○";
                            int rowIdx = dgvTaskList.Rows.Add(new object[] {
                                checkText, taskNo, productLine, material, qty, "✕"
                            });
                            // The grid row index is the key, so the map must be rebuilt whenever
                            // rows are reordered or removed.
                            taskIdMap[rowIdx] = id;

                            var row = dgvTaskList.Rows[rowIdx];
                            if (isDone)
                            {
                                row.Cells[COL_CHECK].Style.ForeColor = Color.FromArgb(39, 174, 96);
                                row.Cells[COL_CHECK].Style.Font = new Font("Microsoft YaHei UI", 11);
                                // Builds the bold variant from the 11 pt font assigned on the line
                                // above.
                                row.Cells[COL_CHECK].Style.Font = new Font(row.Cells[COL_CHECK].Style.Font, FontStyle.Bold);
                                foreach (int c in new[] { COL_TASKNO, COL_LINE, COL_MATERIAL, COL_QTY })
                                {
                                    row.Cells[c].Style.ForeColor = Color.FromArgb(189, 189, 189);
                                }
                                row.Cells[COL_DELETE].Value = "";
                            }
                            else
                            {
                                row.Cells[COL_CHECK].Style.ForeColor = Color.FromArgb(44, 62, 80);
                                row.Cells[COL_DELETE].Style.ForeColor = Color.FromArgb(189, 189, 189);
                            }
                        }
                        lblTaskListTitle.Text = $"回冲列表 ({list.Count})";
                        int newCount = list.Count;
                        int prevTaskCount = lastTaskCount;
                        lastTaskCount = newCount;
                        // An alert fires only on growth after a baseline: previous 3 and new 5
                        // report 2 new entries, while a drop or the first load stays silent.
                        if (prevTaskCount >= 0 && newCount > prevTaskCount)
                            NotifyNewData($"回冲列表新增 {newCount - prevTaskCount} 条数据");
                    }
                }
            }
            catch
            {
                // 忽略
            }
        }

        private async void dgvTaskList_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Rows without a mapped id are ignored.
            if (e.RowIndex < 0) return;
            if (!taskIdMap.ContainsKey(e.RowIndex)) return;

            int taskId = taskIdMap[e.RowIndex];
            var row = dgvTaskList.Rows[e.RowIndex];
            // Read to tell open tasks showing ○ from finished ones showing ✓; only an open task
            // reacts to the tick column.
            string checkVal = row.Cells[COL_CHECK].Value?.ToString() ?? "";

            // 打勾: 标记完成
            if (e.ColumnIndex == COL_CHECK && checkVal == "○")
            {
                // The row is shown as done only after a reply with code "0"; a failure leaves it
                // open.
                if (!await RequestSucceeded($"{PublicClass.dataEntity.MesApiUrl}/mes/completeTask?id={taskId}")) return;

                // 前端同步变绿
                row.Cells[COL_CHECK].Value = "✓";
                row.Cells[COL_CHECK].Style.ForeColor = Color.FromArgb(39, 174, 96);
                row.Cells[COL_CHECK].Style.Font = new Font("Microsoft YaHei UI", 11);
                row.Cells[COL_CHECK].Style.Font = new Font(row.Cells[COL_CHECK].Style.Font, FontStyle.Bold);
                foreach (int c in new[] { COL_TASKNO, COL_LINE, COL_MATERIAL, COL_QTY })
                {
                    row.Cells[c].Style.ForeColor = Color.FromArgb(189, 189, 189);
                }
                row.Cells[COL_DELETE].Value = "";

                // Marking a row done does not change the row count; the title is rewritten with
                // the same number.
                lblTaskListTitle.Text = $"回冲列表 ({dgvTaskList.Rows.Count})";
            }
            // 删除
            else if (e.ColumnIndex == COL_DELETE)
            {
                // The confirm text falls back to a generic label when the task number cell is
                // empty.
                string confirmText = row.Cells[COL_TASKNO].Value?.ToString() ?? "此项";
                var ret = MessageBox.Show($"确定删除 {confirmText} 吗？", "确认删除",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                if (ret == DialogResult.Yes)
                {
                    // As with completion, the row is removed only after a reply with code "0".
                    if (!await RequestSucceeded($"{PublicClass.dataEntity.MesApiUrl}/mes/deleteTask?id={taskId}")) return;

                    // A reload during the dialog or the request rebuilds the grid and the map, so
                    // the task's row is found again by its id. If the reload already left the task
                    // out, no row is removed.
                    int rowIndex = taskIdMap.Where(kv => kv.Value == taskId).Select(kv => kv.Key).DefaultIfEmpty(-1).First();
                    if (rowIndex >= 0)
                    {
                        taskIdMap.Remove(rowIndex);
                        dgvTaskList.Rows.RemoveAt(rowIndex);
                        // Keys above the removed row shift down by one to follow the grid. With
                        // rows 0, 1 and 2 and row 1 removed, key 2 becomes 1 and key 0 stays.
                        var shiftedMap = new Dictionary<int, int>();
                        foreach (var kv in taskIdMap)
                            shiftedMap[kv.Key > rowIndex ? kv.Key - 1 : kv.Key] = kv.Value;
                        taskIdMap = shiftedMap;
                    }
                    lblTaskListTitle.Text = $"回冲列表 ({dgvTaskList.Rows.Count})";
                    ShowSuccessTip("已删除");
                }
            }
        }

        private void SetupTabsByMode()
        {
            // Preselects the first return reason if none is chosen, so the reason check in
            // btnCompleteReturn passes by default.
            if (cboReturnReason.Items.Count > 0 && cboReturnReason.SelectedIndex < 0) cboReturnReason.SelectedIndex = 0;
            // Tab captions and the return list's count column header are reset on every call, and
            // the mode branches below override some of them.
            tabPage1.Text = "绑定";
            tabPage2.Text = "绑定列表";
            tabPageReturn.Text = "退回绑定";
            tabPage5.Text = "退回列表";
            tabPage4.Text = "回冲";
            tabPage3.Text = "回冲列表";
            ColBind2Count.HeaderText = "退回数量";
            ColBind2Count.Width = 90;
            lblBind2Title.Text = "退回列表";

            // The handler is detached while tabs are cleared and re-added, so selection changes
            // here trigger no loads, since Load does its own loading. The finally reattaches it
            // even on error.
            tabControl1.SelectedIndexChanged -= tabControl1_SelectedIndexChanged;
            try
            {
                tabControl1.TabPages.Clear();
                if (startupMode == "tuiliao")
                {
                    // The two- and three-tab modes use fixed 120 x 36 tabs on multiple rows.
                    tabControl1.Multiline = true;
                    tabControl1.SizeMode = TabSizeMode.Fixed;
                    tabControl1.ItemSize = new Size(120, 36);
                    tabControl1.Font = new Font("Microsoft YaHei UI", 10F, FontStyle.Bold);
                    tabControl1.TabPages.Add(tabPageReturn);
                    tabControl1.TabPages.Add(tabPage5);
                    tabControl1.SelectedTab = tabPageReturn;
                    this.Text = "退回绑定";
                    AdjustReturnBoxListHeight();
                }
                else if (startupMode == "task")
                {
                    tabPageReturn.Text = "退回";
                    tabControl1.Multiline = false;
                    tabControl1.SizeMode = TabSizeMode.Fixed;
                    tabControl1.Font = new Font("Microsoft YaHei UI", 9F, FontStyle.Bold);
                    // Five tabs share one row. Each is (width - 8) / 5 wide, with a minimum of 80,
                    // so a width of 545 gives 107.
                    int tabW = Math.Max((tabControl1.ClientSize.Width - 8) / 5, 80);
                    tabControl1.ItemSize = new Size(tabW, 32);
                    tabControl1.TabPages.Add(tabPage2);
                    tabControl1.TabPages.Add(tabPage4);
                    tabControl1.TabPages.Add(tabPage3);
                    tabControl1.TabPages.Add(tabPageReturn);
                    tabControl1.TabPages.Add(tabPage5);
                    // "task" mode opens on the backflush scan tab, and the bind entry tab is not
                    // added.
                    tabControl1.SelectedTab = tabPage4;
                    this.Text = "回冲 / 退回";
                    AdjustReturnBoxListHeight();
                }
                else
                {
                    tabControl1.Multiline = true;
                    tabControl1.SizeMode = TabSizeMode.Fixed;
                    tabControl1.ItemSize = new Size(120, 36);
                    tabControl1.Font = new Font("Microsoft YaHei UI", 10F, FontStyle.Bold);
                    // Default mode shows bind entry, bind list and backflush list; the scan and
                    // return tabs are not added.
                    tabControl1.TabPages.Add(tabPage1);
                    tabControl1.TabPages.Add(tabPage2);
                    tabControl1.TabPages.Add(tabPage3);
                    tabControl1.SelectedTab = tabPage1;
                    this.Text = "绑定料架";
                    AdjustBoxListHeight();
                }
            }
            finally
            {
                tabControl1.SelectedIndexChanged += tabControl1_SelectedIndexChanged;
            }
        }

        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Each tab refreshes its own data when selected; the entry tabs also reload product
            // lines and redo their layout.
            if (tabControl1.SelectedTab == tabPage1)
            {
                LoadBindProductLineList();
                AdjustBoxListHeight();
            }
            else if (tabControl1.SelectedTab == tabPage2)
            {
                LoadBindList();
            }
            else if (tabControl1.SelectedTab == tabPage4)
            {
                if (txtScanBarcode != null) txtScanBarcode.Focus();
            }
            else if (tabControl1.SelectedTab == tabPage3)
            {
                LoadTaskList();
            }
            else if (tabControl1.SelectedTab == tabPageReturn)
            {
                LoadBindProductLineList();
                AdjustReturnBoxListHeight();
                if (txtReturnShelfNo != null) { txtReturnShelfNo.Focus(); txtReturnShelfNo.SelectAll(); }
            }
            else if (tabControl1.SelectedTab == tabPage5)
            {
                LoadReturnList();
            }
        }

        private string GetListTitle(string title, int count)
        {
            // Adds the configured line to a list title. Title 绑定列表 with 4 rows and line L1 gives
            // "绑定列表 (4) - L1"; with no line set the suffix is "- 全部".
            string line = GetConfigProductLine();
            if (string.IsNullOrEmpty(line))
                return $"{title} ({count}) - 全部";
            return $"{title} ({count}) - {line}";
        }

        private async void LoadBindList()
        {
            // Rows are cleared before the request; a failed load leaves the grid empty with a
            // title that has no count.
            dgvBindList.Rows.Clear();
            string productLine = GetConfigProductLine();
            try
            {
                // done=0 asks for pending binds. bagmachine filters by the configured line when
                // one is set, escaped for the URL.
                string url = PublicClass.dataEntity.MesApiUrl + "/mes/getBindList?done=0";
                if (!string.IsNullOrEmpty(productLine))
                    url += "&bagmachine=" + Uri.EscapeDataString(productLine);
                var apiResult = await PublicClass.AsyncRequestWebAPI(null, url);
                if (apiResult != null && apiResult.code == "0" && apiResult.data != null)
                {
                    JArray list = null;
                    if (apiResult.data is JArray arr) list = arr;
                    else if (apiResult.data is JObject obj) list = obj["data"] as JArray;
                    if (list != null)
                    {
                        foreach (var item in list)
                        {
                            string shelfNo = item["bagnumber"]?.ToString() ?? "";
                            string line = item["bagmachine"]?.ToString() ?? "";
                            string boxCount = item["boxcount"]?.ToString() ?? "0";
                            string bindTime = item["bindtime"]?.ToString() ?? "";
                            // Timestamps longer than 16 characters are cut to characters 11 to 15,
                            // which for "yyyy-MM-dd HH:mm:ss" is HH:mm; shorter values are shown
                            // unchanged.
                            if (bindTime.Length > 16) bindTime = bindTime.Substring(11, 5);
                            // Every row starts with ○, since only pending binds are requested.
                            int rowIdx = dgvBindList.Rows.Add(new object[] { "○", shelfNo, line, boxCount, bindTime });
                            dgvBindList.Rows[rowIdx].Cells[COL_BIND_CHECK].Style.ForeColor = Color.FromArgb(44, 62, 80);
                        }
                        lblBindTitle.Text = GetListTitle("绑定列表", list.Count);
                        int newCount = list.Count;
                        int prevBindCount = lastBindCount;
                        lastBindCount = newCount;
                        if (prevBindCount >= 0 && newCount > prevBindCount)
                            NotifyNewData($"绑定列表新增 {newCount - prevBindCount} 条数据");
                        // Returning here skips the fallback title below, which is reached only
                        // when the reply or list is missing or an exception was swallowed.
                        return;
                    }
                }
            }
            catch { }
            lblBindTitle.Text = string.IsNullOrEmpty(productLine) ? "绑定列表 - 全部" : "绑定列表 - " + productLine;
        }

        private async void LoadReturnList()
        {
            dgvBindList2.Rows.Clear();
            string productLine = GetConfigProductLine();
            // Return entries are filtered with the line prefixed by "TL-", so L1 becomes TL-L1;
            // with no line set, no filter is sent.
            string bagmachine = string.IsNullOrEmpty(productLine) ? "" : "TL-" + productLine;
            try
            {
                string url = PublicClass.dataEntity.MesApiUrl + "/mes/getReturnList?done=0";
                if (!string.IsNullOrEmpty(bagmachine))
                    url += "&bagmachine=" + Uri.EscapeDataString(bagmachine);
                var apiResult = await PublicClass.AsyncRequestWebAPI(null, url);
                if (apiResult != null && apiResult.code == "0" && apiResult.data != null)
                {
                    JArray list = null;
                    if (apiResult.data is JArray arr) list = arr;
                    else if (apiResult.data is JObject obj) list = obj["data"] as JArray;
                    if (list != null)
                    {
                        foreach (var item in list)
                        {
                            string shelfNo = item["bagnumber"]?.ToString() ?? "";
                            string line = item["bagmachine"]?.ToString() ?? "";
                            // The quantity prefers returnqty, then boxcount, then "0".
                            string qty = item["returnqty"]?.ToString() ?? item["boxcount"]?.ToString() ?? "0";
                            string bindTime = item["bindtime"]?.ToString() ?? "";
                            if (bindTime.Length > 16) bindTime = bindTime.Substring(11, 5);
                            int rowIdx = dgvBindList2.Rows.Add(new object[] { "○", shelfNo, line, qty, bindTime });
                            dgvBindList2.Rows[rowIdx].Cells[COL_BIND_CHECK].Style.ForeColor = Color.FromArgb(44, 62, 80);
                        }
                        lblBind2Title.Text = GetListTitle("退回列表", list.Count);
                        int newCount = list.Count;
                        int prevReturnCount = lastReturnCount;
                        lastReturnCount = newCount;
                        if (prevReturnCount >= 0 && newCount > prevReturnCount)
                            NotifyNewData($"退回列表新增 {newCount - prevReturnCount} 条数据");
                        return;
                    }
                }
            }
            catch
            {
            }
            lblBind2Title.Text = string.IsNullOrEmpty(productLine) ? "退回列表 - 全部" : "退回列表 - " + productLine;
        }

        private async void dgvBindList_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            var row = dgvBindList.Rows[e.RowIndex];
            string checkVal = row.Cells[COL_BIND_CHECK].Value?.ToString() ?? "";
            if (e.ColumnIndex != COL_BIND_CHECK || checkVal != "○") return;

            string shelfNo = row.Cells[COL_BIND_SHELF].Value?.ToString() ?? "";
            if (string.IsNullOrEmpty(shelfNo)) return;

            await ConfirmBindRow(shelfNo);
        }

        private async void dgvBindList2_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            var row = dgvBindList2.Rows[e.RowIndex];
            string checkVal = row.Cells[COL_BIND_CHECK].Value?.ToString() ?? "";
            if (e.ColumnIndex != COL_BIND_CHECK || checkVal != "○") return;

            string shelfNo = row.Cells[COL_BIND_SHELF].Value?.ToString() ?? "";
            if (string.IsNullOrEmpty(shelfNo)) return;

            await ConfirmReturnRow(shelfNo);
        }

        private async Task ConfirmReturnRow(string shelfNo)
        {
            // The row is removed only after a Yes and a reply with code "0". A failure shows the
            // reply msg or the exception text and keeps the row.
            var ret = MessageBox.Show($"确认 {shelfNo} 的退回吗？", "确认完成",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (ret != DialogResult.Yes) return;
            // The shelf number is sent as returnNo, escaped for the URL.
            if (!await RequestSucceeded(PublicClass.dataEntity.MesApiUrl + "/mes/completeReturn?returnNo=" + Uri.EscapeDataString(shelfNo))) return;
            RemoveShelfRow(dgvBindList2, shelfNo);
            // The title is recounted from the remaining rows.
            lblBind2Title.Text = GetListTitle("退回列表", dgvBindList2.Rows.Count);
            ShowSuccessTip("已完成退回");
        }

        private async Task ConfirmBindRow(string shelfNo)
        {
            // Same flow for binds, identified by bagnumber, and the same lookup of the row by shelf
            // number; completing a bind removes it from the pending list.
            var ret = MessageBox.Show($"确认 {shelfNo} 的收料吗？", "确认完成",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (ret != DialogResult.Yes) return;
            if (!await RequestSucceeded(PublicClass.dataEntity.MesApiUrl + "/mes/completeBind?bagnumber=" + Uri.EscapeDataString(shelfNo))) return;
            RemoveShelfRow(dgvBindList, shelfNo);
            lblBindTitle.Text = GetListTitle("绑定列表", dgvBindList.Rows.Count);
            ShowSuccessTip("已完成绑定");
        }

        /// <summary>
        /// Sends a completion or delete request; true only for a reply with code "0". A failure
        /// shows the reply msg or the exception text.
        /// </summary>
        private async Task<bool> RequestSucceeded(string url)
        {
            try
            {
                var result = await PublicClass.AsyncRequestWebAPI(null, url);
                if (result != null && result.code == "0") return true;
                ShowErrorTip("操作失败: " + result?.msg);
            }
            catch (Exception ex)
            {
                ShowErrorTip("操作异常: " + ex.Message);
            }
            return false;
        }

        /// <summary>
        /// The row is found by its shelf number after the dialog and the request: a reload meanwhile
        /// rebuilds the grid, so the clicked index may name another row by now. If the reload
        /// already left the shelf out, no row is removed.
        /// </summary>
        private static void RemoveShelfRow(DataGridView grid, string shelfNo)
        {
            var doneRow = grid.Rows.Cast<DataGridViewRow>().FirstOrDefault(r => (r.Cells[COL_BIND_SHELF].Value?.ToString() ?? "") == shelfNo);
            if (doneRow != null) grid.Rows.Remove(doneRow);
        }

        private void btnRefreshBind_Click(object sender, EventArgs e)
        {
            // LoadBindList is async void, so it returns at its first await and the tip shows
            // before the reply arrives.
            LoadBindList();
            ShowSuccessTip("绑定列表已刷新");
        }

        private void btnRefreshBind2_Click(object sender, EventArgs e)
        {
            LoadReturnList();
            ShowSuccessTip("退回列表已刷新");
        }

        /// <summary>
        /// These wrappers give every tip the same TipDurationMs duration and arguments.
        /// </summary>
        private void ShowSuccessTip(string msg) => Sunny.UI.FormEx.ShowSuccessTip(this, msg, TipDurationMs, true);
        private void ShowErrorTip(string msg) => Sunny.UI.FormEx.ShowErrorTip(this, msg, TipDurationMs, true);
        private void ShowWarningTip(string msg) => Sunny.UI.FormEx.ShowWarningTip(this, msg, TipDurationMs, true);
    }
}
