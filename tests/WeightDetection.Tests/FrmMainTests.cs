/*
 * Exercises the weighing inspection form end to end. Open loads settings and the report, then
 * opens frmMain for a job number as if it were typed and confirmed with Enter. Read pushes raw
 * scale bytes into the form's ShowReading handler. The tests then read labels, the check list
 * saved on the server, and the message boxes and confirmation answers handled by Ui. The last test
 * reaches frmMain from the bill list in frmCheck.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Sunny.UI;
using Xunit;

namespace WeightDetection.Tests
{
    public class FrmMainTests
    {
        // as frmLogin opens it after a login; the seed's WO-Q001 part PT-A1: box 0.5, part 0.125, box net 2.5 ± 0.05
        private static frmMain Open(string jobId)
        {
            MesServer.Start();
            PublicClass.getDataEntity();
            PublicClass.InitializeReport();
            var f = new frmMain("称重检验员", "qc01");
            f.Show();
            Ui.Get<UITextBox>(f, "txtJobId").Text = jobId;
            // A '\r' key press stands in for the Enter key that loads the job. An empty or unknown
            // number shows an error instead (see EmptyOrUnknownJobNumberShowsError).
            Ui.Call(f, "txtJobId_KeyPress", null, new KeyPressEventArgs('\r'));
            return f;
        }

        /// <summary>
        /// Bytes go in as the serial port would deliver them, so a frame split over calls, or
        /// several frames in one call, can be tested.
        /// </summary>
        private static void Read(frmMain f, string text) => Ui.Call(f, "ShowReading", Encoding.ASCII.GetBytes(text));

        private static string Text(frmMain f, string control) => Ui.Get<Control>(f, control).Text;

        [Fact]
        public void OpenJobShowsPartCardsFirstSelected()
        {
            var f = Open("WO-Q001");
            var cards = Ui.Get<UIFlowLayoutPanel>(f, "flpPartList").Controls.OfType<PartsCard>().ToList();
            Assert.Equal(new[] { "PT-A1", "PT-A2" }, cards.Select(c => c.Data.PartCode));
            // Loading a job makes the first part card the clicked one.
            Assert.Same(cards[0], Ui.Get<PartsCard>(f, "lastClickCard"));
            Assert.Contains("WO-Q001", Text(f, "lblBill"));
            f.Dispose();
        }

        [Fact]
        public void ReadingGivesWeightCountAndGrade()
        {
            var f = Open("WO-Q001");
            Read(f, "wn0003.0");                 // a frame split over two reads counts once it ends
            // Without its line end, the partial frame has not produced a weight yet.
            Assert.Equal("0.00 kg", Text(f, "lblWeight"));
            Read(f, "0kg\r\n");
            // The two pieces join into "wn0003.00kg\r\n". By the seed figures, 3.00 − 0.5 box =
            // 2.5 net, and 2.5 / 0.125 = 20 parts. 2.5 lies within 2.5 ± 0.05, so it passes.
            Assert.Equal("3.00 kg", Text(f, "lblWeight"));
            Assert.Equal("数量：20", Text(f, "lblCount"));
            Assert.Equal("合格", Text(f, "lblResult"));
            // Only 2.80 counts. 2.80 − 0.5 = 2.30 gives 18.4 parts, shown as 18, and 2.30 lies
            // outside 2.45–2.55, so it fails.
            Read(f, "wn0002.90kg\r\nwn0002.80kg\r\n");   // the last reading wins
            Assert.Equal("数量：18", Text(f, "lblCount"));
            Assert.Equal("不合格", Text(f, "lblResult"));
            f.Dispose();
        }

        [Fact]
        public void SaveListsTheCheckThenDeleteRemovesIt()
        {
            var f = Open("WO-Q002");
            Read(f, "wn0002.20kg\r\n");
            // The first blemish button is passed as the sender, as a real click would pass it.
            Ui.Call(f, "Blemish_Click", Ui.Get<FlowLayoutPanel>(f, "flpBlemish").Controls[0], EventArgs.Empty);
            // Ids already on the server are recorded first, so the newly saved check can be told
            // apart from seed data or checks left by earlier runs.
            var before = PublicClass.QueryCheckList("WO-Q002").data.Select(p => p.id).ToList();
            Ui.Call(f, "btnSave_Click", null, EventArgs.Empty);
            var saved = PublicClass.QueryCheckList("WO-Q002").data.Single(p => !before.Contains(p.id));
            Assert.Equal(2.2m, saved.onCount);
            Assert.Equal(30m, saved.cutCount);
            Assert.Equal("合格", saved.grade);

            var grid = Ui.Get<DataGridView>(f, "dgvPrintedList");
            grid.ClearSelection();
            // Column 0 of the printed list holds the check id.
            grid.Rows.Cast<DataGridViewRow>().Single(r => (int)r.Cells[0].Value == saved.id).Selected = true;
            // Ui.Answer presets the reply to the next confirmation. No must leave the check on the
            // server; Yes deletes it.
            Ui.Answer(false);
            Ui.Call(f, "btnDelete_Click", null, EventArgs.Empty);
            Assert.Contains(PublicClass.QueryCheckList("WO-Q002").data, p => p.id == saved.id);
            Ui.Answer(true);
            Ui.Call(f, "btnDelete_Click", null, EventArgs.Empty);
            Assert.DoesNotContain(PublicClass.QueryCheckList("WO-Q002").data, p => p.id == saved.id);
            f.Dispose();
        }

        [Fact]
        public void SaveWithoutReadingIsRefused()
        {
            var f = Open("WO-Q001");
            // Cleared so that only this call's messages are checked.
            Ui.Messages.Clear();
            Ui.Call(f, "btnSave_Click", null, EventArgs.Empty);
            Assert.Contains("请先称重！", Ui.Messages);
            f.Dispose();
        }

        [Fact]
        public void FinishAsksThenFinishesThePart()
        {
            var f = Open("WO-Q001");
            Ui.Messages.Clear();
            Ui.Answer(false);
            Ui.Call(f, "btnFinish_Click", null, EventArgs.Empty);
            Assert.DoesNotContain("已完成！", Ui.Messages);
            Ui.Answer(true);
            Ui.Call(f, "btnFinish_Click", null, EventArgs.Empty);
            Assert.Contains("已完成！", Ui.Messages);
            f.Dispose();
        }

        [Fact]
        public void EmptyOrUnknownJobNumberShowsError()
        {
            Ui.Messages.Clear();
            // The form is disposed right away, because only the error message matters here.
            Open("").Dispose();
            Assert.Contains("请输入工单号！", Ui.Messages);
            Open("WO-NONE").Dispose();
            Assert.Contains("未获取到工单信息！", Ui.Messages);
        }

        [Fact]
        public void FrmCheckListsBillsAndOpensOneInFrmMain()
        {
            MesServer.Start();
            var check = new frmCheck();
            check.Show();
            var grid = Ui.Get<fzGrid>(check, "gridBill");
            // Unfiltered, the bill list holds several bills; searching for WO-Q001 must leave
            // exactly one.
            Assert.True(grid.TotalRecords > 1);
            Ui.Get<UITextBox>(check, "query").Text = "WO-Q001";
            Ui.Call(check, "BtnSearch_Click", null, EventArgs.Empty);
            Assert.Equal(1, grid.TotalRecords);
            string bill = null;
            int parts = 0;
            // read while the dialog is up: frmCut disposes it once it closes
            var opened = Ui.Modal(() => Ui.Call(check, "GridBill_RowDoubleClick", null, new DataGridViewCellEventArgs(0, 0)), DialogResult.Cancel, () =>
            {
                // Runs while the modal dialog is still open. The part list can fill after the form
                // appears, so the test waits for both cards before reading.
                var frm = Application.OpenForms.OfType<frmMain>().Single();
                Ui.WaitFor(() => Ui.Get<UIFlowLayoutPanel>(frm, "flpPartList").Controls.Count == 2);
                (bill, parts) = (Text(frm, "lblBill"), Ui.Get<UIFlowLayoutPanel>(frm, "flpPartList").Controls.Count);
            });
            Assert.IsType<frmMain>(opened);
            Assert.Contains("WO-Q001", bill);
            Assert.Equal(2, parts);
            check.Dispose();
        }
    }
}
