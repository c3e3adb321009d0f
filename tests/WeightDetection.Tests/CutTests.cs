using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Sunny.UI;
using Xunit;

namespace WeightDetection.Tests
{
    // the cutting dialog as frmCut opens it; the seed's bills WO-C001 (program P1001, first part cut no P1001-1)
    // and WO-C002 (P1002), fabric barcodes FAB-0001..FAB-0004
    public class CutTests
    {
        /// <summary>
        /// plc.txt sits beside the test binaries and holds one "address = value" line per PLC
        /// entry.
        /// </summary>
        private static readonly string Plc = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.txt");

        // written shared, as the PLC stand-in reads and writes the file, so that the program's PLC reads never collide with it
        private static void SetPlc(string memory)
        {
            using (var writer = new StreamWriter(new FileStream(Plc, FileMode.Create, FileAccess.Write, FileShare.ReadWrite | FileShare.Delete)))
                writer.Write(memory);
        }

        /// <summary>
        /// The server must run and the settings and report setup must be loaded before the window
        /// is built. Disposing frmCut afterwards leaves the returned window open, so the caller
        /// must close it.
        /// </summary>
        private static frmCutWin Open(string billcode, string cutCode)
        {
            MesServer.Start();
            PublicClass.getDataEntity();
            PublicClass.InitializeReport();
            using (var cut = new frmCut("裁床操作员", "op01"))
            {
                var win = (frmCutWin)Ui.Call(cut, "CreateJobForm", "裁床操作员", "op01", billcode, cutCode);
                win.Show();
                Assert.True(Ui.WaitFor(() => Ui.Get<UILabel>(win, "lblSpec").Text != ""));
                Assert.True(Ui.WaitFor(() => Rows(win).Length == Fabrics(win).Length));
                return win;
            }
        }

        /// <summary>
        /// This is the server's own fabric list for the bill under 切割 and the spec the window
        /// shows. Tests compare it with the grid and with what a scan saved.
        /// </summary>
        private static PublicClass.FabricInfo[] Fabrics(frmCutWin win) =>
            PublicClass.GetFabricInfo(Ui.Get<PublicClass.BillData>(win, "lastBillData").billid, "切割", Ui.Get<UILabel>(win, "lblSpec").Text).data.list.ToArray();

        private static DataGridViewRow[] Rows(frmCutWin win) => Ui.Get<UIDataGridView>(win, "dgvPrintedList").Rows.Cast<DataGridViewRow>().ToArray();

        /// <summary>
        /// Column 5 of dgvPrintedList holds the fabric barcode, and null means no row carries it.
        /// </summary>
        private static DataGridViewRow Row(frmCutWin win, string barcode) => Rows(win).FirstOrDefault(r => (string)r.Cells[5].Value == barcode);

        /// <summary>
        /// Passes '\r' as if Enter were pressed in txtRemark.
        /// </summary>
        private static void Scan(frmCutWin win, string barcode)
        {
            Ui.Get<UITextBox>(win, "txtRemark").Text = barcode;
            Ui.Call(win, "txtRemark_KeyPress", null, new KeyPressEventArgs('\r'));
        }

        /// <summary>
        /// This reads one column of the first matching bill, so the bill must exist, or indexing
        /// the empty result fails.
        /// </summary>
        private static object Bill(string billcode, string column) =>
            ((Newtonsoft.Json.Linq.JArray)PublicClass.ExecSql($"select {column} from bills where billcode = '{billcode}'").data)[0][column].ToObject<object>();

        [Fact]
        public void BillDoubleClickedInListOpensWithItsParts()
        {
            MesServer.Start();
            using (var cut = new frmCut("裁床操作员", "op01"))
            {
                cut.Show();
                var grid = Ui.Get<fzGrid>(cut, "gridBill");
                Assert.True(Ui.WaitFor(() => grid.TotalRecords > 0));
                int row = Enumerable.Range(0, grid.TotalRecords).First(i => (grid.GetRowDataByIndex(i) as PublicClass.BillData)?.billcode == "WO-C001");
                string[] seen = null;
                // The timer is started before the double-click handler because seen is read right
                // after that call returns. Every 100 ms the timer looks for an open frmCutWin with
                // part cards, records its job id, project label, spec and part codes, then closes
                // it.
                var timer = new Timer { Interval = 100 };
                timer.Tick += (s, e) =>
                {
                    var win = Application.OpenForms.OfType<frmCutWin>().FirstOrDefault();
                    var cards = win == null ? new PartsCard[0] : Ui.Get<UIFlowLayoutPanel>(win, "flpPartList").Controls.OfType<PartsCard>().ToArray();
                    if (cards.Length == 0) return;
                    timer.Stop();
                    seen = new[] { Ui.Get<UITextBox>(win, "txtJobId").Text, Ui.Get<UILabel>(win, "lbldyeitemname").Text, Ui.Get<UILabel>(win, "lblSpec").Text, string.Join(",", cards.Select(c => c.Data.PartCode)) };
                    win.Close();
                };
                timer.Start();
                Ui.Call(cut, "GridBill_RowDoubleClick", null, new DataGridViewCellEventArgs(0, row));
                timer.Dispose();
                Assert.Equal(new[] { "WO-C001", "项目名称:座椅面套", "P1001-1", "PT-A1,PT-A2" }, seen);
            }
        }

        [Fact]
        public void ScannedFabricIsSavedOnceAndDeleted()
        {
            var win = Open("WO-C001", "P1001");
            Scan(win, "FAB-0001");
            Assert.True(Ui.WaitFor(() => Row(win, "FAB-0001") != null));
            var row = Row(win, "FAB-0001");
            // Cells 1 to 4 of the new row must match the seeded fabric FAB-0001.
            Assert.Equal(new object[] { "FAB-A01", "FAB-A01", "B240501", "35.50" }, row.Cells.Cast<DataGridViewCell>().Skip(1).Take(4).Select(c => c.Value));
            int count = Rows(win).Length;

            Ui.Messages.Clear();
            Scan(win, "FAB-0001");
            Assert.True(Ui.WaitFor(() => Ui.Messages.Contains("已经存在，不需要再次保存")));
            // A second scan of the same barcode must report 已经存在 and leave the server's fabric
            // count as it was.
            Assert.Equal(count, Fabrics(win).Length);

            Ui.Get<UIDataGridView>(win, "dgvPrintedList").ClearSelection();
            Row(win, "FAB-0001").Selected = true;
            Ui.Answer(true);
            Ui.Call(win, "btPrintedListDelete_Click", null, EventArgs.Empty);
            Assert.True(Ui.WaitFor(() => Row(win, "FAB-0001") == null));
            Assert.DoesNotContain(Fabrics(win), f => f.remark == "FAB-0001");
            win.Close();
        }

        [Fact]
        public void FailedBillQueryLooksUpNoFabrics()
        {
            MesServer.Start();
            PublicClass.getDataEntity();
            PublicClass.dataEntity.MesApiUrl = "http://127.0.0.1:9";
            Ui.Messages.Clear();
            using (var cut = new frmCut("裁床操作员", "op01"))
            {
                var win = (frmCutWin)Ui.Call(cut, "CreateJobForm", "裁床操作员", "op01", "WO-C001", "P1001");
                win.Show();
                Assert.True(Ui.WaitFor(() => Ui.Messages.Any(m => m.StartsWith("获取工单信息失败"))));
                // This waits out a second so that any fabric lookup started after the failure
                // would have had time to report, before checking that none did.
                Ui.WaitFor(() => false, 1000);
                Assert.DoesNotContain(Ui.Messages, m => m.StartsWith("获取面料信息失败"));
                win.Close();
            }
            PublicClass.getDataEntity();
        }

        [Fact]
        public void PrintWritesTheSelectedFabricsCuttingLabel()
        {
            var win = Open("WO-C001", "P1001");
            // The template name and output path are kept so that the finally block can restore the
            // template and persist it with updateDataTxt.
            string template = PublicClass.dataEntity.PrintTemplateName, output = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "print-output.txt");
            try
            {
                // a cutting station chooses the cutting label under 品名ID 9001
                using (var choose = new frmPrintTemplate())
                {
                    Ui.Get<UITextBox>(choose, "txtItemId").Text = "9001";
                    Ui.Call(choose, "btnDownload_Click", null, EventArgs.Empty);
                }
                Scan(win, "FAB-0004");
                Assert.True(Ui.WaitFor(() => Row(win, "FAB-0004") != null));
                Ui.Get<UIDataGridView>(win, "dgvPrintedList").ClearSelection();
                Row(win, "FAB-0004").Selected = true;
                File.Delete(output);
                Ui.Call(win, "btnPrint_Click", null, EventArgs.Empty);
                // The record line must carry the scanned fabric with the bill WO-C001 and its
                // first part PT-A1.
                Assert.Contains("面料条码=FAB-0004; 工单号=WO-C001; 零件号=PT-A1;", File.ReadAllText(output));
            }
            finally
            {
                win.Close();
                PublicClass.dataEntity.PrintTemplateName = template;
                PublicClass.updateDataTxt();
            }
        }

        [Fact]
        public void StartNeedsFabricsAndFinishNeedsTheCuttersCsv()
        {
            // Emptying both chuck entries means starting needs at least one fabric in the list.
            // Removing the csv folder means finishing first finds no cutter report.
            PublicClass.WriteIni("卡盘", "轴1", "");
            PublicClass.WriteIni("卡盘", "轴2", "");
            string csv = Path.Combine(Environment.CurrentDirectory, PublicClass.ReadIni("APP", "csvHome"));
            if (Directory.Exists(csv)) Directory.Delete(csv, true);
            var win = Open("WO-C002", "P1002");

            Ui.Call(win, "uiSymbolButton1_Click", null, EventArgs.Empty);
            Assert.Contains("上架面料列表为空的情况下， 2个卡盘需要扫布料号", Ui.Messages);
            Scan(win, "FAB-0003");
            Assert.True(Ui.WaitFor(() => Row(win, "FAB-0003") != null));
            Ui.Messages.Clear();
            var qr = Ui.Modal(() =>
            {
                Ui.Call(win, "uiSymbolButton1_Click", null, EventArgs.Empty);
                Ui.WaitFor(() => Ui.Messages.Contains("操作成功"));
            });
            Assert.IsType<frmQRCode>(qr);
            // Starting opens a frmQRCode window and sets the bill to 切割开始 with cut code P1002-1.
            Assert.Equal(("切割开始", "P1002-1"), ((string)Bill("WO-C002", "reviewed"), (string)Bill("WO-C002", "cutcode")));

            Ui.Call(win, "uiSymbolButton3_Click", null, EventArgs.Empty);
            Assert.Contains("没有检测到切割机有完成当前P1002切割程序号的作业，切割工单不能完成。", Ui.Messages);
            Directory.CreateDirectory(csv);
            // Finishing must record 20.0. That is 12.5 + 7.5 from the two Completed rows, and the
            // Aborted row's 3 is left out.
            File.WriteAllText(Path.Combine(csv, "Jobs_" + DateTime.Now.ToString("yyyyMMdd") + ".csv"),
                "MARKER,CUT STATE,CUT PERIMETER\nP1002-A,Completed,12.5\nP1002-B,Aborted,3\nP1002-C,Completed,7.5\n");
            Ui.Messages.Clear();
            Ui.Call(win, "uiSymbolButton3_Click", null, EventArgs.Empty);
            Assert.True(Ui.WaitFor(() => Ui.Messages.Contains("操作成功")));
            Assert.Equal(("切割完成", 20.0), ((string)Bill("WO-C002", "reviewed"), Convert.ToDouble(Bill("WO-C002", "cutlength"))));
            win.Close();
            // The bill is put back to 切割开始 so that later runs still find it.
            PublicClass.ChangeBillStatus(102, "切割开始", "P1002");   // back in the list of bills to cut
            Directory.Delete(csv, true);
        }

        [Fact]
        public void ChuckClosedReadsTheBarcodeFromThePlcAndSavesTheFabric()
        {
            // swAxis1 must first turn active while DBX0.0 is 1. Dropping DBX0.0 to 0 is the chuck
            // closing that the test then waits on, with STRING4 supplying the barcode.
            SetPlc("DB1.DBX0.0 = 1\nDB1.DBX0.1 = 0\nDB1.DBW2 = 0\nDB1.STRING4 = FAB-0002\n");
            var win = Open("WO-C001", "P1001");
            try
            {
                Assert.True(Ui.WaitFor(() => Ui.Get<UISwitch>(win, "swAxis1").Active));
                SetPlc("DB1.DBX0.0 = 0\nDB1.DBX0.1 = 0\nDB1.DBW2 = 0\nDB1.STRING4 = FAB-0002\n");
                // the dialog waits 20 s after the chuck closes before it reads the barcode
                Assert.True(Ui.WaitFor(() => Row(win, "FAB-0002") != null, 40000));
                Assert.Equal("FAB-0002", PublicClass.ReadIni("卡盘", "轴1"));
            }
            finally
            {
                win.Close();
                // Deleting plc.txt keeps this PLC state out of later tests.
                File.Delete(Plc);
            }
        }

        [Fact]
        public void ChuckTwoClosedIsReadWhileChuckOneStaysOpen()
        {
            // Both flags start at 1 and only DBX0.1 drops to 0, so the barcode must be saved for
            // chuck 2, in 轴2, while chuck 1 stays open.
            SetPlc("DB1.DBX0.0 = 1\nDB1.DBX0.1 = 1\nDB1.DBW2 = 0\nDB1.STRING4 = FAB-0003\n");
            var win = Open("WO-C001", "P1001");
            try
            {
                Assert.True(Ui.WaitFor(() => Ui.Get<UISwitch>(win, "swAxis2").Active));
                SetPlc("DB1.DBX0.0 = 1\nDB1.DBX0.1 = 0\nDB1.DBW2 = 0\nDB1.STRING4 = FAB-0003\n");
                Assert.True(Ui.WaitFor(() => Row(win, "FAB-0003") != null, 40000));
                Assert.Equal("FAB-0003", PublicClass.ReadIni("卡盘", "轴2"));
            }
            finally
            {
                win.Close();
                File.Delete(Plc);
            }
        }
    }
}
