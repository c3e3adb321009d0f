/*
 * Runs a weighing inspection screen. A job number loads one bill and its parts as cards, and
 * choosing a card together with readings from a serial scale gives a piece count and a pass or
 * fail result. Saving posts the inspection with its blemish counts and then prints a label. Scale
 * bytes arrive on the port's event thread and are passed to the UI thread with BeginInvoke, so the
 * weight and result fields are written on the UI thread. UpdateCheckResult runs after both a card
 * click and a new weight, so the result follows whichever changed last. LoadPrintedList refills
 * the grid and PrintedList together, which keeps each row index matched to a list entry.
 */
using RJCP.IO.Ports;
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using static WeightDetection.PublicClass;

namespace WeightDetection
{
    /// <summary>
    /// 称重检验：选工单和零件，读电子秤，按重量算数量并判定合格，保存检验并打印标签
    /// </summary>
    public partial class frmMain : UIForm
    {
        /// <summary>
        /// The selected part card. It is null until a card is chosen and is reset on each job load,
        /// and while null, saving, finishing and the result calculation are all blocked.
        /// </summary>
        private PartsCard lastClickCard;
        private byte[] lastReceivedData;
        /// <summary>
        /// The first bill from the last successful query. Its billcode is used for saving and for
        /// the printed-list query.
        /// </summary>
        private BillData lastBillData;
        /// <summary>
        /// Records behind dgvPrintedList, held in the same order as the grid rows, so
        /// btnDelete_Click can map a selected row index to a record id.
        /// </summary>
        private List<PublicClass.PrintedLabel> PrintedList;
        private string UserCode;
        private SerialPortStream serialPort;
        /// <summary>
        /// Holds text after the last line ending, so a frame split across two reads is joined on
        /// the next read.
        /// </summary>
        private string scaleBuffer = "";
        /// <summary>
        /// The last parsed scale weight, shown with a "kg" suffix. Values of zero or below count as
        /// no weighing.
        /// </summary>
        private double currentWeight;
        /// <summary>
        /// currentCount and currentPass are computed by UpdateCheckResult and read by
        /// btnSave_Click.
        /// </summary>
        private int currentCount;
        private bool currentPass;

        public frmMain(string userName, string userCode)
        {
            InitializeComponent();
            Text += "  操作人：" + userName;
            UserCode = userCode;
            // 每个疵点一个按钮，点击一次计数加一
            foreach (string name in PublicClass.dataEntity.Blemishs ?? new List<string>())
            {
                // Tag keeps the click count, starting at 0. Name keeps the bare blemish name so
                // Text can be rebuilt from it.
                UIButton btn = new UIButton { Name = name, Text = name, Tag = 0, Size = new Size(110, 36) };
                btn.Click += Blemish_Click;
                flpBlemish.Add(btn);
            }
        }

        /// <summary>
        /// Used by callers that already know the job. An empty jobId leaves the form unchanged;
        /// otherwise the job loads with the given cutCode.
        /// </summary>
        public void SetJobId(string jobId, string cutCode)
        {
            if (!string.IsNullOrEmpty(jobId))
            {
                txtJobId.Text = jobId;
                LoadJobInfo(jobId, cutCode);
            }
        }

        private void txtJobId_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar != (char)Keys.Enter) return;
            // Marking the key handled stops the text box from acting on the Enter character
            // itself.
            e.Handled = true;
            string jobId = txtJobId.Text.Trim();
            if (jobId == "")
            {
                this.ShowErrorDialog2("请输入工单号！");
                return;
            }
            LoadJobInfo(jobId, "");
        }

        private void LoadJobInfo(string jobId, string cutCode)
        {
            // Per-job state is cleared first, so a failed lookup leaves no old bill or part
            // selected.
            lastBillData = null;
            lastClickCard = null;
            flpPartList.Clear();
            dgvPrintedList.Rows.Clear();
            lblBill.Text = "";

            QueryBillResponse billResponse = PublicClass.QueryBill(jobId, "", "", "", cutCode);
            if (billResponse == null || billResponse.code != "0")
            {
                this.ShowErrorDialog2("获取工单信息失败：" + (billResponse?.msg ?? "未知错误"));
                // A bill failure stops here, before the part list and the printed list load.
                return;
            }
            if (billResponse.data == null || billResponse.data.Count == 0)
            {
                this.ShowErrorDialog2("未获取到工单信息！");
                return;
            }
            // Only the first bill in the response is used, even if the query returns several.
            lastBillData = billResponse.data[0];
            lblBill.Text = $"工单号:{lastBillData.billcode}  项目名称:{lastBillData.dyeitemname}  规格:{lastBillData.dyeitemspec}  切割程序号:{lastBillData.companyname}";

            BillDetailResponse detailResponse = PublicClass.GetBillDetail(lastBillData.billid, lastBillData.dyeitem2code);
            if (detailResponse == null || detailResponse.code != "0")
            {
                this.ShowErrorDialog2("获取零件列表失败：" + (detailResponse?.msg ?? "未知错误"));
            }
            else
            {
                // AddCards returns the first card, or null. Clicking that card in code selects it
                // and computes a result from the weight already on screen.
                PartsCard firstCard = PartsCard.AddCards(flpPartList, detailResponse.data, PartsCard_Click);
                if (firstCard != null) PartsCard_Click(firstCard, EventArgs.Empty);
            }
            // This runs even when the part-list query failed, so the printed labels still show.
            LoadPrintedList();
        }

        private void PartsCard_Click(object sender, EventArgs e)
        {
            // MarkSelected takes the old card and the new one and returns the card to remember.
            lastClickCard = PartsCard.MarkSelected(lastClickCard, (PartsCard)sender);
            UpdateCheckResult();
        }

        private void Blemish_Click(object sender, EventArgs e)
        {
            UIButton btn = (UIButton)sender;
            // For example, a button named X reads "X×3" after three clicks.
            btn.Tag = (int)btn.Tag + 1;
            btn.Text = btn.Name + "×" + btn.Tag;
        }

        #region 电子秤

        private void frmMain_Load(object sender, EventArgs e)
        {
            SerialPortConfig config = Commons.ParseSerialConfig(PublicClass.dataEntity.CHENCOM, PublicClass.dataEntity.CHENInputSet);
            // If opening fails, serialPort stays null and the label shows the port and error in
            // red.
            serialPort = Commons.OpenSerialPort(config, Scale_DataReceived, out string error);
            lblScale.Text = serialPort != null
                ? $"电子秤：已连接({config.PortName} {PublicClass.dataEntity.CHENInputMode})"
                : $"电子秤：未连接({config.PortName} {error})";
            lblScale.ForeColor = serialPort != null ? Color.Green : Color.Red;
        }

        private void Scale_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            if (serialPort == null || !serialPort.IsOpen) return;
            // Reads only the bytes available now and trims the buffer to the count actually read.
            // BeginInvoke does not wait, so the port thread is not held by UI work.
            byte[] buffer = new byte[serialPort.BytesToRead];
            int n = serialPort.Read(buffer, 0, buffer.Length);
            Array.Resize(ref buffer, n);
            if (n > 0) BeginInvoke(new Action(() => ShowReading(buffer)));
        }

        /// <summary>
        /// 电子秤数据：友声3100-B2 按十六进制解析，其余型号按行（CR/LF）解析，显示最后一个有效重量
        /// </summary>
        private void ShowReading(byte[] data)
        {
            lastReceivedData = data;
            if ("上海友声3100-B2".Equals(PublicClass.dataEntity.CHENInputMode))
            {
                // In this mode each chunk is parsed alone as BitConverter's hyphenated hex text,
                // so bytes 0x30 and 0x31 become "30-31". No line buffering is done.
                ShowWeight(Commons.getChenData(BitConverter.ToString(data)));
                return;
            }
            scaleBuffer += Encoding.ASCII.GetString(data);
            string[] lines = scaleBuffer.Split('\r', '\n');
            // 未收完的一帧留到下次
            scaleBuffer = lines[lines.Length - 1].Length > 100 ? "" : lines[lines.Length - 1];
            // Complete lines are scanned from newest to oldest, and only the first one getChenData
            // accepts is shown, so older frames in the same chunk are skipped.
            for (int i = lines.Length - 2; i >= 0; i--)
            {
                string weight = Commons.getChenData(lines[i].Trim());
                if (weight != "")
                {
                    ShowWeight(weight);
                    return;
                }
            }
        }

        private void ShowWeight(string weight)
        {
            if (weight == "") return;
            currentWeight = Convert.ToDouble(weight);
            lblWeight.Text = currentWeight.ToString("0.00") + " kg";
            UpdateCheckResult();
        }

        /// <summary>
        /// 数量 = (重量 - 箱重) / 单重；净重在箱净重 ± 公差内为合格
        /// </summary>
        private void UpdateCheckResult()
        {
            // Clearing the labels does not reset currentCount or currentPass. Those values are
            // guarded only by btnSave_Click checking the card and the weight.
            if (lastClickCard == null || currentWeight <= 0)
            {
                lblCount.Text = "";
                lblResult.Text = "";
                return;
            }
            PartsCard.PartsCardData d = lastClickCard.Data;
            // Example: a weight of 12.5, a box of 0.5 and a part weight of 0.4 give a net of 12.0
            // and a count of 30. A box net weight of 12.2 with a tolerance of 0.3 passes, since
            // 0.2 ≤ 0.3.
            double net = currentWeight - d.BoxWeight;
            // A part weight of zero or below gives a count of 0 instead of a division. Math.Round
            // rounds halves to even, so 2.5 becomes 2.
            currentCount = d.PartWeight > 0 ? (int)Math.Round(net / d.PartWeight) : 0;
            currentPass = Math.Abs(net - d.BoxNetWeight) <= d.Tolerance;
            lblCount.Text = "数量：" + currentCount;
            lblResult.Text = currentPass ? "合格" : "不合格";
            lblResult.ForeColor = currentPass ? Color.Green : Color.Red;
        }

        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The handler is detached and the port closed before any exit.
            Commons.CloseSerialPort(ref serialPort, Scale_DataReceived);
            // 登录后直接打开时是主窗口，关闭即退出程序（从工单列表打开时是对话框）
            if (!Modal && e.CloseReason != CloseReason.ApplicationExitCall) Application.Exit();
        }

        #endregion

        private void btnSave_Click(object sender, EventArgs e)
        {
            // A new batch code is fetched only after the checks pass. It serves as both the
            // inspection's checkCode and each blemish record's checkcode.
            if (lastClickCard == null || lastBillData == null)
            {
                this.ShowErrorDialog2("请先选择零件！");
                return;
            }
            if (currentWeight <= 0)
            {
                this.ShowErrorDialog2("请先称重！");
                return;
            }
            NextCodeResponse code = PublicClass.NextCode();
            if (code == null || code.code != "0")
            {
                this.ShowErrorDialog2("获取批号失败：" + code?.msg);
                return;
            }
            CheckData check = new CheckData
            {
                billDetailid = lastClickCard.Data.billdetailid,
                itemid = lastClickCard.Data.itemId,
                billCode = lastBillData.billcode,
                checkCode = code.data,
                oncount = currentWeight,
                cutcount = currentCount,
                grade = currentPass ? "合格" : "不合格",
                checkusercode = UserCode,
                machineid = PublicClass.dataEntity.MachineName,
                checkdate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
            };
            List<UIButton> blemishButtons = flpBlemish.Controls.OfType<UIButton>().ToList();
            // Only blemishes clicked at least once are sent, each with its count as text.
            List<BadPoint> badPoints = blemishButtons.Where(b => (int)b.Tag > 0)
                .Select(b => new BadPoint { bugname = b.Name, bugcount = b.Tag.ToString(), checkcode = code.data }).ToList();

            SaveCheckResponse result = PublicClass.SaveCheck(check, badPoints);
            // This response's code is compared as a number, while the other responses are compared
            // as the string "0".
            if (result == null || result.code != 0)
            {
                this.ShowErrorDialog2("保存失败，" + result?.msg);
                return;
            }
            // Counters reset only after a successful save, so a failed save keeps the clicks for a
            // retry.
            foreach (UIButton b in blemishButtons)
            {
                b.Tag = 0;
                b.Text = b.Name;
            }
            this.ShowSuccessTip("保存成功！");
            LoadPrintedList();
            try
            {
                // The label prints by the id that SaveCheck returns. A print error is reported,
                // but the saved record remains.
                PublicClass.PrintBill(PublicClass.dataEntity.PrintTemplateName, new Dictionary<string, string> { { "单据ID", result.data.ToString() } }, PublicClass.dataEntity.ItemPrintQty);
            }
            catch (Exception ex)
            {
                this.ShowErrorDialog2("打印失败：" + ex.Message);
            }
        }

        private void LoadPrintedList()
        {
            dgvPrintedList.Rows.Clear();
            // The grid is cleared before the query, so on failure it stays empty.
            QueryCheckListResponse response = PublicClass.QueryCheckList(lastBillData.billcode);
            if (response == null || response.code != "0")
            {
                this.ShowErrorDialog2("获取已打印列表失败：" + response?.msg);
                return;
            }
            PrintedList = response.data ?? new List<PublicClass.PrintedLabel>();
            foreach (PublicClass.PrintedLabel p in PrintedList)
            {
                dgvPrintedList.Rows.Add(p.id, p.checkCode, p.onCount, p.cutCount, p.grade, p.checkDate);
            }
            if (dgvPrintedList.Rows.Count > 0)
            {
                // The first row is preselected so that reprint and delete have a target.
                dgvPrintedList.Rows[0].Selected = true;
            }
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            PrintSelectedRow(this, dgvPrintedList);
        }

        /// <summary>
        /// 补打列表中选中的标签（没有选中时打印第一行），frmMain、frmCutWin 共用
        /// </summary>
        internal static void PrintSelectedRow(Form owner, DataGridView dgvPrintedList)
        {
            // This is static so other forms can share it, as long as column 0 of their grid holds
            // the record id. With nothing selected, the first row is selected and printed.
            if (dgvPrintedList.Rows.Count == 0)
            {
                Sunny.UI.FormEx.ShowErrorDialog2(owner, "没有可打印的数据！");
                return;
            }
            if (dgvPrintedList.SelectedRows.Count == 0)
            {
                dgvPrintedList.Rows[0].Selected = true;
            }
            int SelectRowIndex = dgvPrintedList.SelectedRows[0].Index;

            var findData = new System.Collections.Generic.Dictionary<string, string>();

            // Column 0 holds the record id, passed to the template as 单据ID.
            findData.Add("单据ID", dgvPrintedList.Rows[SelectRowIndex].Cells[0].Value.ToString());
            PublicClass.PrintBill(PublicClass.dataEntity.PrintTemplateName, findData, PublicClass.dataEntity.ItemPrintQty);
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (dgvPrintedList.SelectedRows.Count == 0)
            {
                this.ShowErrorDialog2("请先选择要删除的项目！");
                return;
            }
            // This depends on the grid rows having been added in PrintedList order.
            int printedId = PrintedList[dgvPrintedList.SelectedRows[0].Index].id;
            if (!FormEx.ShowAskDialog2(this, "确认删除\"" + printedId + "\"该标签？", false, UIMessageDialogButtons.Cancel))
            {
                return;
            }
            DeleteResponse result = PublicClass.DeleteLabel(printedId);
            if (result == null || result.code != "0")
            {
                this.ShowErrorDialog2("删除失败，" + result?.msg);
                return;
            }
            this.ShowSuccessTip("已成功删除！");
            LoadPrintedList();
        }

        private void btnFinish_Click(object sender, EventArgs e)
        {
            if (lastClickCard == null)
            {
                this.ShowErrorDialog2("请先选择零件！");
                return;
            }
            if (!FormEx.ShowAskDialog2(this, "确认完成零件\"" + lastClickCard.Data.PartCode + "\"？", false, UIMessageDialogButtons.Cancel))
            {
                return;
            }
            // Only the server is updated; the part cards are not reloaded afterwards.
            FinishResponse result = PublicClass.FinishByDetailId(lastClickCard.Data.billdetailid);
            if (result == null || result.code != "0")
            {
                this.ShowErrorDialog2("完成失败，" + result?.msg);
                return;
            }
            this.ShowSuccessTip("已完成！");
        }
    }
}
