/*
 * Drives the andon status window against the MES test server. OpenAndon repeats the startup steps,
 * the tests press the window's buttons, and then they read back both DeviceStatusManager's current
 * status and the status the server holds for the configured asset. The last test checks that the
 * update dialog downloads an offered file and reports a missing one as failed.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace WeightDetection.Tests
{
    public class DevStatusTests
    {
        // As Program.Main does for "andon": settings, status rules, the server's status, the window.
        private static frmDevStatus OpenAndon()
        {
            MesServer.Start();
            PublicClass.getDataEntity();
            DeviceStatusManager.Initialize();
            DeviceStatusManager.RefreshCurrentStatusFromServer();
            var frm = new frmDevStatus(true, null);
            frm.Show();
            return frm;
        }

        private static void Click(frmDevStatus frm, string panel, string text)
        {
            // Buttons are matched by the end of their text because the selected status button
            // carries a "● " prefix, as the first test asserts. First throws if no button matches.
            var btn = Ui.Get<FlowLayoutPanel>(frm, panel).Controls.Cast<Button>().First(b => b.Text.EndsWith(text));
            btn.PerformClick();
        }

        /// <summary>
        /// Asks the server rather than the manager for the status of dataEntity's AssetCode, so the
        /// tests see whether a click was actually posted. Null data gives null.
        /// </summary>
        private static string ServerStatus() =>
            PublicClass.GetMachineStatus(PublicClass.dataEntity.AssetCode).data?.ToString();

        [Fact]
        public void StatusChangesFollowTheTransitionRules()
        {
            using (var frm = OpenAndon())
            {
                Click(frm, "flpStatus", "生产开始");
                Assert.Equal("生产开始", DeviceStatusManager.CurrentStatus);
                Assert.Equal("生产开始", ServerStatus());
                Assert.Contains(Ui.Get<FlowLayoutPanel>(frm, "flpStatus").Controls.Cast<Button>(), b => b.Text == "● 生产开始");

                // "休息开始" is not a valid next status after "生产开始" (see DeviceStatusTransitions).
                // The click therefore only shows the transition tip, and the server keeps the old
                // status.
                Click(frm, "flpStatus", "休息开始");
                Assert.Contains(DeviceStatusManager.GetTransitionTip("生产开始"), Ui.Messages);
                Assert.Equal("生产开始", ServerStatus());

                Click(frm, "flpStatus", "生产结束");
                Assert.Equal("生产结束", ServerStatus());
            }
        }

        [Fact]
        public void CallButtonNotifiesThePerson()
        {
            using (var frm = OpenAndon())
            {
                int before = Ui.Messages.Count;
                Click(frm, "flpCall", "机修");
                Assert.Contains("13800000002", PublicClass.ExecSql("select phone from calls where personname = '机修'").data.ToString());
                // The call button must raise exactly one message box.
                Assert.Equal(before + 1, Ui.Messages.Count);
            }
        }

        [Fact]
        public void UpdateDownloadsTheFileAndReportsFailure()
        {
            string url = MesServer.Start() + "/check/";
            // A fresh GUID file name in the temp folder keeps a run from reusing an earlier
            // download.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".exe");
            using (var frm = new FrmUpdateProgress())
            {
                frm.SetDownloadInfo(url + "检验终端3_update_1.0.6.exe", path, "1.0.6");   // the seed offers version 1.0.6
                frm.ShowDialog();
                Assert.True(frm.DownloadSuccess);
                Assert.True(new FileInfo(path).Length > 0);
            }
            using (var frm = new FrmUpdateProgress())
            {
                // A file name the server doesn't offer must leave DownloadSuccess false.
                frm.SetDownloadInfo(url + "missing.exe", path + ".2", "2.0");
                frm.ShowDialog();
                Assert.False(frm.DownloadSuccess);
            }
        }
    }
}
