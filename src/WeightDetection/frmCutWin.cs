/*
 * Runs a cutting-station form that links a selected cut program and job to a PLC through S7Net and
 * to back-end job-status calls. On load, a worker thread builds the PLC client. The client's
 * status event, plus a 2-second timer, keep a connection flag and the chuck switches current. When
 * a chuck goes from open to closed, the form reads a fabric barcode, stores it in the INI section
 * "卡盘" under 轴1 or 轴2, and parses it. The start-cut button reads those INI values too. Start and
 * finish buttons post status changes on worker tasks, and SafeInvoke routes every result back to
 * the UI thread.
 */
using Newtonsoft.Json;
using RJCP.IO.Ports;
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;
using System.Windows.Forms;
using static WeightDetection.PublicClass;
using Timer = System.Windows.Forms.Timer;

namespace WeightDetection
{
    public partial class frmCutWin : UIForm
    {
        /// <summary>
        /// Current selection; PartsCard.MarkSelected takes the old and new cards and returns the
        /// one to keep.
        /// </summary>
        private PartsCard lastClickCard;
        private byte[] lastReceivedData;
        /// <summary>
        /// Both cut buttons read billid and dyeitem2code from it, so it must be set before either
        /// is clicked.
        /// </summary>
        private BillData lastBillData;
        private List<PublicClass.PrintedLabel> PrintedList;
        private string UserCode;
        private List<PublicClass.PrintedBlemishList> printedBlemishList;
        private int currentEditPrintedId = 0; 
        /// <summary>
        /// Set only by UpdateCutStatusDisplay and embedded into the window title there.
        /// </summary>
        private string currentCutStatus = "";
        /// <summary>
        /// Written by the UI thread (status event) and by the timer's pool task, and it gates
        /// UpdateAxisStatusAsync, so a stale false skips chuck reads for that tick.
        /// </summary>
        private bool isPlcConnected = false;
        /// <summary>
        /// Latch set when the chuck reads open; it is cleared only after a non-empty barcode is
        /// read once the chuck closes, so an empty read is retried on the next tick.
        /// </summary>
        private bool previousAxis1ChuckOpen = false;
        private bool previousAxis2ChuckOpen = false;
        private string previousFabricBarcode = "";
        private SerialPortStream serialPort;
        private SerialPortStream barcodePort;
        private frmCut parentForm;
        S7Net plcClient;
        private Timer plcStatusTimer;
        private System.ComponentModel.IContainer components = null;

        private TableLayoutPanel tableLayoutPanel1;
        private UIPanel uiPanel1;
        private UIPanel uiPanel2;
        private UILabel uiLabel2;
        private UITextBox txtJobId;
        private TableLayoutPanel tableLayoutPanel2;
        private UILabel lblcompanyname;
        private UILabel lbldyeitemtemper;
        private UILabel lbldyeitemspec;
        private UILabel lbldyeitemname;
        private UILabel lblexpgoodscount;
        private UILabel lbldyeitemweight;
        private UIFlowLayoutPanel flpPartList;
        private TableLayoutPanel tableLayoutPanel3;
        private UILabel uiLabel11;
        private UILabel uiLabel12;
        private UILabel uiLabel15;
        private UILabel uiLabel16;
        private UITextBox txtRemark;
        private UISymbolButton uiSymbolButton1;
        private UILabel uiLabel18;
        private UISymbolButton btPrintedListDelete;
        private UIDataGridView dgvPrintedList;
        private Timer timerModbus;
        private UILabel uiLabel3;
        private UITextBox txtBatch;
        private UIPanel pnJobIdQuery;
        private UIDataGridView dgvJobList;
        private DataGridViewTextBoxColumn Column7;
        private DataGridViewTextBoxColumn Column8;
        private DataGridViewTextBoxColumn Column9;
        private DataGridViewTextBoxColumn Column6;
        private DataGridViewTextBoxColumn Column1;
        private DataGridViewTextBoxColumn Column2;
        private DataGridViewTextBoxColumn Column3;
        private DataGridViewTextBoxColumn Column4;
        private DataGridViewTextBoxColumn Column5;
        private UISymbolButton uiSymbolButton2;
        private UISymbolButton btnSave;
        private UITextBox txtItemName;
        private UITextBox txtCheckId;
        private UISymbolButton uiSymbolButton3;
        private UILabel lblSpec;
        private UILabel uiLabel1;
        private UITextBox txtViewCount;
        private UIPanel panelPLC;
        private UISwitch swAxis1;
        private UISwitch swAxis2;
        private UISymbolButton btnPrint;
        private UISymbolButton btSettings;
        private UISymbolButton uiSymbolButton4;

        /// <summary>
        /// From a worker thread, Invoke blocks until the delegate finishes on the UI thread and the
        /// boxed result is cast back to T; on the UI thread the delegate runs directly.
        /// </summary>
        private T SafeInvoke<T>(Func<T> action)
        {
            if (InvokeRequired)
            {
                return (T)Invoke(action);
            }
            return action();
        }

        private void SafeInvoke(Action action)
        {
            if (InvokeRequired)
            {
                Invoke(action);
            }
            else
            {
                action();
            }
        }

        /// <summary>
        /// Manual fabric entry and saving are enabled only when the INI value is exactly "是"; a
        /// missing key falls back to "否" and leaves them disabled.
        /// </summary>
        public frmCutWin(string userName, string userCode)
        {
            InitializeComponent();
            // UpdateCutStatusDisplay later rebuilds the title from UserCode, so this name suffix
            // lasts only until that method first runs.
            Text += "  操作人：" + userName;
            UserCode = userCode;
            bool enableItemSave = PublicClass.ReadIni("设置", "是否运行手工保存面料", "否").Equals("是");
            this.txtItemName.Enabled = enableItemSave;
            this.txtCheckId.Enabled = enableItemSave;
            this.txtBatch.Enabled = enableItemSave;
            this.txtRemark.Enabled = enableItemSave;
            this.txtViewCount.Enabled = enableItemSave;
            this.btnSave.Enabled = enableItemSave;
        }

        #region PLC连接相关方法

        /// <summary>
        /// Called from the worker task in frmCutWin_Load. The status handler is attached before
        /// connecting so the first change is not missed. Connection runs in a separate
        /// fire-and-forget task, so only construction errors reach this catch.
        /// </summary>
        private void InitializePlcConnection()
        {
            try
            {
                plcClient = new S7Net(PublicClass.ReadIni("APP", "PLC", "192.168.34.40"));
                plcClient.ConnectionStatusChanged += OnPlcConnectionStatusChanged;
                SafeInvoke(new Action(() => {
                    InitializePlcUI();
                }));
                _ = Task.Run(async () => {
                    await ConnectToPlcAsync();
                });
            }
            catch (System.Exception ex)
            {
                SafeInvoke(new Action(() =>
                {
                    FormEx.ShowErrorDialog2(this, "PLC接口初始化失败: " + ex.Message, false, 0);
                }));
            }
        }

        /// <summary>
        /// Re-dispatches itself to the UI thread, because a Windows Forms timer raises Tick on the
        /// thread that created it. Each call adds another DoubleClick handler and another running
        /// timer.
        /// </summary>
        private void InitializePlcUI()
        {
            if (InvokeRequired)
            {
                Invoke(new Action(InitializePlcUI));
                return;
            }

            // 初始化UISwitch显示
            swAxis1.Text = "轴1";
            swAxis2.Text = "轴2";

            // 添加双击事件处理
            panelPLC.DoubleClick += PanelPLC_DoubleClick;

            // 初始化定时器用于更新状态显示
            plcStatusTimer = new Timer();
            // Poll period of 2000 ms, which also sets how often a chuck open/close change can be
            // noticed.
            plcStatusTimer.Interval = 2000; // 每2秒检查一次
            plcStatusTimer.Tick += PlcStatusTimer_Tick;
            plcStatusTimer.Start();
        }

        /// <summary>
        /// The event may come from any thread, so the flag write and the repaint are both
        /// marshalled together.
        /// </summary>
        private void OnPlcConnectionStatusChanged(object sender, bool isConnected)
        {
            SafeInvoke(new Action(() =>
            {
                isPlcConnected = isConnected;
                UpdatePlcStatusDisplay();
            }));
        }

        /// <summary>
        /// Must run on the UI thread; callers marshal before calling.
        /// </summary>
        private void UpdatePlcStatusDisplay()
        {
            if (isPlcConnected)
            {
                panelPLC.FillColor = Color.LightGreen;
                panelPLC.RectColor = Color.Green;
            }
            else
            {
                panelPLC.FillColor = Color.LightCoral;
                panelPLC.RectColor = Color.Red;
            }
            panelPLC.Invalidate();
        }

        /// <summary>
        /// Tick arrives on the UI thread, but the PLC reads run in the pool so they do not freeze
        /// the form. Each tick starts a new task without waiting for the previous one, so ticks
        /// keep running their own reads while an earlier task sits in a 20 s delay below.
        /// </summary>
        private void PlcStatusTimer_Tick(object sender, EventArgs e)
        {
            _ = Task.Run(async () =>
            {
                try
                {
                    if (plcClient != null)
                    {
                        // 检查PLC连接状态是否发生变化
                        bool currentConnectionStatus = plcClient.IsConnected();
                        
                        // Repaints only when the live state differs from the cached flag, so
                        // steady ticks cost no UI work.
                        if (isPlcConnected != currentConnectionStatus)
                        {
                            isPlcConnected = currentConnectionStatus;
                            
                            if (InvokeRequired)
                            {
                                Invoke(new Action(() => UpdatePlcStatusDisplay()));
                            }
                            else
                            {
                                UpdatePlcStatusDisplay();
                            }
                        }
                        

                        // 更新卡盘状态
                        await UpdateAxisStatusAsync();
                    }
                }
                catch (Exception)
                {
                    // 连接异常时更新状态为断开
                    if (isPlcConnected)
                    {
                        // Any exception from IsConnected or the axis reads is treated as a
                        // disconnection.
                        isPlcConnected = false;
                        
                        if (InvokeRequired)
                        {
                            Invoke(new Action(() => UpdatePlcStatusDisplay()));
                        }
                        else
                        {
                            UpdatePlcStatusDisplay();
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Per-axis sequence, traced for 轴1: tick A reads Item1 true, so the INI barcode is cleared
        /// and the latch set. Tick B reads false, so after 20 s it reads "X". The INI holds "", so
        /// "X" is written, the fabric counts as new, the latch clears, and 轴1 is parsed. If the
        /// same barcode is read again, it is stored nothing new and no parse happens. Both axes use
        /// the same ReadFabricBarcodeAsync call.
        /// </summary>
        private async Task UpdateAxisStatusAsync()
        {
            if (!isPlcConnected || plcClient == null) return;

            // 读取卡盘状态
            var axis1Status = await plcClient.ReadAxis1ChuckStatusAsync();
            var axis2Status = await plcClient.ReadAxis2ChuckStatusAsync();

            // 更新UISwitch显示
            this.SafeInvoke(() => swAxis1.Active = axis1Status.Item1);
            this.SafeInvoke(() => swAxis2.Active = axis2Status.Item1);

            // 读取卡盘运动状态
            var axisMotionStatus = await plcClient.ReadAxisMotionStatusAsync();

            System.Diagnostics.Debug.WriteLine(previousAxis1ChuckOpen+"/"+previousAxis2ChuckOpen.ToString()+"/"+axisMotionStatus.ToString());
            bool isNewFabric = false;
            bool isNewFabric2 = false;
            // Item1 drives both the switch and this open test; an open chuck wipes the stored
            // barcode so a reload is never mistaken for the old fabric.
            if (axis1Status.Item1)
            {
                PublicClass.WriteIni("卡盘", "轴1", "");
                previousAxis1ChuckOpen = true;
            }
            
            // The switch was just set from axis1Status.Item1 by a blocking Invoke, so this test is
            // true only for a latched chuck that now reads closed.
            if (previousAxis1ChuckOpen && !swAxis1.Active) // 卡盘关闭状态
            {
                // Waits 20 s before reading the barcode, and this holds up the rest of this pass,
                // including axis 2.
                await Task.Delay(20000);
                var fabricBarcode = await plcClient.ReadFabricBarcodeAsync();
                if (!string.IsNullOrEmpty(fabricBarcode))
                {
                    if (!PublicClass.ReadIni("卡盘", "轴1", "").Equals(fabricBarcode))
                    {
                        PublicClass.WriteIni("卡盘", "轴1", fabricBarcode);
                        isNewFabric = true;
                    }
                    previousAxis1ChuckOpen = false;
                }
            }

            if (axis2Status.Item1)
            {
                PublicClass.WriteIni("卡盘", "轴2", "");
                previousAxis2ChuckOpen = true;
            }
            
            if (previousAxis2ChuckOpen && !swAxis2.Active) // 卡盘关闭状态
            {
                await Task.Delay(20000);
                var fabricBarcode = await plcClient.ReadFabricBarcodeAsync();
                if (!string.IsNullOrEmpty(fabricBarcode))
                {
                    if (!PublicClass.ReadIni("卡盘", "轴2", "").Equals(fabricBarcode))
                    {
                        PublicClass.WriteIni("卡盘", "轴2", fabricBarcode);
                        isNewFabric2 = true;
                    }
                    previousAxis2ChuckOpen = false;
                }
            }

            // isNewFabric is set only in the same block that clears the latch, so the parse runs
            // exactly when this pass stored a new barcode.
            if ( !previousAxis1ChuckOpen & isNewFabric)
            {
                
                await ParseAndFillFabricAddressAsync("轴1");
            } 

            if (!previousAxis2ChuckOpen & isNewFabric2)
            {
                await ParseAndFillFabricAddressAsync("轴2");
            }
        }
        #endregion

        /// <summary>
        /// Finishes cutting. csvHasCutNo returns 0 when no finished job for this cut program is
        /// found, and the status change is refused. Otherwise the returned length is posted with
        /// "切割完成". The empty cutNo passed on means no QR label is shown.
        /// </summary>
        private void uiSymbolButton3_Click(object sender, EventArgs e)
        {
            // Runs on the UI thread before the task, so a null lastBillData throws here rather
            // than in the caught block.
            double cutLength = Commons.csvHasCutNo(lastBillData.dyeitem2code);
            if (cutLength == 0)
            {
                FormEx.ShowErrorDialog2(this, "没有检测到切割机有完成当前" + lastBillData.dyeitem2code + "切割程序号的作业，切割工单不能完成。", false,0);
                return;
            }
            Task.Run(() =>
            {
                try
                {
                    var result = PublicClass.ChangeBillStatus(lastBillData.billid, "切割完成", lastBillData.dyeitem2code, cutLength);
                    
                    // 安全地调用UI方法
                    this.SafeInvoke(() => HandleJobResultAsync(result, ""));
                }
                catch (Exception ex)
                {
                    SafeInvoke(() => FormEx.ShowErrorDialog2(this, "工单状态更新失败：" + ex.Message, false, 0));
                }
            });
        }

        /// <summary>
        /// Starts cutting. It needs a cut number from PartsCard_Click and some fabric source
        /// (printed rows or a stored chuck barcode). It then fires a PLC read task and posts "切割开始"
        /// with length 0. On success, HandleJobResultAsync shows the QR label for cutNo.
        /// </summary>
        private void uiSymbolButton1_Click(object sender, EventArgs e)
        {

            string cutNo = lblSpec.Text;
            if (string.IsNullOrEmpty(cutNo))
            {
                FormEx.ShowErrorDialog2(this, "获取切割号失败！",false, 0);
                return;
            }

            var curJobId = txtJobId.Text;
            if (dgvPrintedList.Rows.Count == 0
                && "".Equals(PublicClass.ReadIni("卡盘", "轴1", ""))
                && "".Equals(PublicClass.ReadIni("卡盘", "轴2", ""))               )
            { 
                FormEx.ShowErrorDialog2(this, "上架面料列表为空的情况下， 2个卡盘需要扫布料号", false, 0);
                return;
            }

            //开始切割前先读取卡盘运动状态，以保证下一次出图后，如果卡盘没变化，任然可以读取数据
            _ = Task.Run(async () =>
            {
                try
                {
                    // 检查PLC是否已连接
                    if (plcClient == null || !plcClient.IsConnected())
                    {
                        SafeInvoke(() => FormEx.ShowInfoTip(this,"PLC未连接，跳过卡盘状态读取", 1000, true));
                        return;
                    }

                    var axisMotionStatus = await plcClient.ReadAxisMotionStatusAsync();
                    // Axis 1 is parsed only for motion status 1 with a stored barcode; an empty
                    // INI value means nothing was read since the chuck last opened.
                    if (axisMotionStatus == 1 && !"".Equals(PublicClass.ReadIni("卡盘", "轴1", "")))
                    {
                        SafeInvoke(() => FormEx.ShowSuccessTip(this, "正在读取卡盘1的面料...", 1000, true));
                        await ParseAndFillFabricAddressAsync("轴1");
                    }
                    // The connection is checked again after the 3 s pause, since it may have
                    // dropped; the second read decides axis 2.
                    await Task.Delay(3000);
                    if (plcClient != null && plcClient.IsConnected())
                    {
                        // 读取卡盘运动状态
                        axisMotionStatus = await plcClient.ReadAxisMotionStatusAsync();
                        if (axisMotionStatus == 2 && !"".Equals(PublicClass.ReadIni("卡盘", "轴2", "")))
                        {
                            SafeInvoke(() => FormEx.ShowSuccessTip(this, "正在读取卡盘2的面料...", 1000, true));
                            await ParseAndFillFabricAddressAsync("轴2");
                        }
                    }

                }
                catch (Exception ex)
                {
                    SafeInvoke(() => FormEx.ShowErrorDialog2(this, "读取PLC状态失败: " + ex.Message, false, 0));
                }
            });

            // This check runs right after the PLC task is started, without waiting for it, so
            // fabric parsed by that task does not count for this click.
            if (dgvPrintedList.Rows.Count == 0)
            {
                FormEx.ShowErrorDialog2(this, "上架面料列表不能为空，请扫描布料号。", false, 0);
                return;
            }
            Task.Run(() =>
            {
                try
                {
                    var result = PublicClass.ChangeBillStatus(lastBillData.billid, "切割开始", cutNo, 0);
                    // 安全地调用UI方法
                    this.SafeInvoke(() => HandleJobResultAsync(result, cutNo));
                }
                catch (Exception ex)
                {
                    SafeInvoke(() => FormEx.ShowErrorDialog2(this, "工单状态更新失败：" + ex.Message, false, 0));
                }
            });


        }
        /// <summary>
        /// Reached through SafeInvoke, so it runs on the UI thread, which the direct ShowSuccessTip
        /// call depends on. The result's code is compared as the string "0". It contains no await,
        /// so it finishes before returning and callers drop the completed Task.
        /// </summary>
        private async Task HandleJobResultAsync(dynamic result, string cutNo)
        {
            if (result == null)
            {
                SafeInvoke(() => FormEx.ShowErrorDialog2(this, "工单状态更新失败，详细原因请查看日志", false, 0));
                return;
            }

            if (result.code != "0")
            {
                SafeInvoke(() => FormEx.ShowErrorDialog2(this, $"工单状态更新失败，{result.msg}", false, 0));
                return;
            }
            
            FormEx.ShowSuccessTip(this,"操作成功", 1000, true);

            //切割开始时打印切割程序号的二维码标签

            if (!"".Equals(cutNo))
            {
                // The dialog is modal, so the UI waits until the label window is closed.
                frmQRCode frm = new frmQRCode(cutNo);
                frm.ShowDialog();
            }
        }

        /// <summary>
        /// Works synchronously despite its name; the calling thread blocks during
        /// ParseGardaLiaCheck. The barcode is re-read from the INI for the given axis key, so it
        /// must be stored before the call. Success requires code "0" and non-null data. Any
        /// exception, including from the network call, goes to context.ShowParseError on the UI
        /// thread.
        /// </summary>
        private Task ParseAndFillFabricAddressAsync(string axis)
        {
            var context = new FabricParseContext { form = this, axis = axis, fabricBarcode = PublicClass.ReadIni("卡盘", axis, "") };
            try
            {
                // 调用解析接口
                var result = new FabricParseResultContext { context = context, parseResult = PublicClass.ParseGardaLiaCheck(context.fabricBarcode) };
                if (result.parseResult.code == "0" && result.parseResult.data != null)
                {
                    SafeInvoke(result.ApplyResult);
                }
                else
                {
                    SafeInvoke(result.ShowParseFailure);
                }
            }
            catch (Exception)
            {
                SafeInvoke(context.ShowParseError);
            }
            
            return Task.CompletedTask;
        }

        private async Task ConnectToPlcAsync()
        {
            if (plcClient != null)
            {
                // A false result only raises a tip; the status colour changes through the event or
                // the next timer tick.
                bool connected = await plcClient.ConnectAsync();
                if (!connected)
                {
                    SafeInvoke(() => FormEx.ShowInfoTip(this,"PLC连接失败，请检查网络连接", 1000, true));
                }
            }
        }

        #region UI交互相关方法

        /// <summary>
        /// PLC显示面板双击事件处理
        /// </summary>
        private void PanelPLC_DoubleClick(object sender, EventArgs e)
        {
            // Reconnection runs in the pool and only failure is announced; success shows up as the
            // panel turning green via the event or the timer comparison.
            if (!isPlcConnected)
            {
                if (FormEx.ShowAskDialog2(this, "PLC未连接，是否尝试重新连接？", false, UIMessageDialogButtons.Cancel))
                {
                    _ = Task.Run(async () =>
                    {
                        if (plcClient != null)
                        {
                            bool reconnected = await plcClient.ReconnectAsync();
                            if (!reconnected)
                            {
                                SafeInvoke(() => FormEx.ShowErrorDialog2(this,"PLC重连失败，请检查网络连接", false, 0));
                            }
                        }
                    });
                }
            } else
            {
                FormEx.ShowInfoTip(this, "PLC已连接", 1000, true);
            }
        }

        public void SetParentForm(frmCut parent)
        {
            parentForm = parent;
        }

        /// <summary>
        /// Null or empty job ids are ignored, leaving the current text and loaded job unchanged.
        /// </summary>
        public void SetJobId(string jobId,string cutCode)
        {
            if(!string.IsNullOrEmpty(jobId))
            {
                txtJobId.Text = jobId;
                LoadJobInfo(jobId, cutCode);
            }
        }

        /// <summary>
        /// Both values must be non-empty; for example cut "A1" and job "J9" give a title with both,
        /// while an empty job id resets the title to just the operator.
        /// </summary>
        private void UpdateCutStatusDisplay()
        {
            string cutNo = lblSpec.Text;
            string jobId = txtJobId.Text;
            
            if (!string.IsNullOrEmpty(cutNo) && !string.IsNullOrEmpty(jobId))
            {
                currentCutStatus = $"当前切割程序号：{cutNo} | 工单号：{jobId}";
                this.Text = $"切割程序 操作人：{UserCode} | {currentCutStatus}";
            }
            else
            {
                currentCutStatus = "";
                this.Text = $"切割程序 操作人：{UserCode}";
            }
        }


        /// <summary>
        /// The 1 s delay lets the form appear before the tip. InitializePlcConnection then runs on
        /// this worker thread, which is why it and InitializePlcUI marshal their UI work.
        /// </summary>
        private void frmCutWin_Load(object sender, EventArgs e)
        {
            _ = Task.Run(async () => {
                await Task.Delay(1000);
                if (InvokeRequired)
                {
                    Invoke(new Action(() =>
                    {
                        FormEx.ShowInfoTip(this,"正在后台连接PLC...", 1000, true);
                    }));
                }
                else
                {
                    FormEx.ShowInfoTip(this,"正在后台连接PLC...", 1000, true);
                }

                InitializePlcConnection();
            });
        }

        private void PartsCard_Click(object sender, EventArgs e)
        {
            PartsCard clickCard = (PartsCard)sender;
            // Clears the form before marking the new card, so the spec written below is not wiped
            // by clearForm.
            clearForm();
            lastClickCard = PartsCard.MarkSelected(lastClickCard, clickCard);
            // 更新尺寸标签
            lblSpec.Text = clickCard.Data.Spec;
        }
        
        private void btPrintedListDelete_Click(object sender, EventArgs e)
        {
            if (dgvPrintedList.Rows.Count == 0)
            {
                FormEx.ShowErrorDialog2(this,"没有可删除的数据！", false, 0);
                return;
            }
            if (dgvPrintedList.SelectedRows.Count == 0)
            {
                FormEx.ShowErrorDialog2(this, "请先选择要删除的项目！", false, 0);
                return;
            }

            // Only the first selected row is used; column 0 holds the printed id and must convert
            // to an int.
            int selectedIndex = dgvPrintedList.SelectedRows[0].Index;

            int printedId = Convert.ToInt32(dgvPrintedList.Rows[selectedIndex].Cells[0].Value);
            if (!FormEx.ShowAskDialog2(this,"确认删除\"" + dgvPrintedList.Rows[selectedIndex].Cells[0].Value + "\"该标签？", false, UIMessageDialogButtons.Cancel))
            {
                return;
            }

            // 异步执行删除操作，避免阻塞UI
            _ = Task.Run(() => 
            {
                try
                {
                    var result = PublicClass.DeleteStatusDetail(printedId);
                    
                    // 安全地调用UI方法
                    SafeInvoke(() => HandleDeleteResult(result, selectedIndex, printedId));
                }
                catch (System.Exception ex)
                {
                    SafeInvoke(() => FormEx.ShowErrorDialog2(this, "删除失败：" + ex.Message, false, 0));
                }
            });

        }
        #endregion
    }
}
