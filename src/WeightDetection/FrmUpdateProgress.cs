/*
 * Progress window of the update that PublicClass.checkUpdate offers at login: ShowDialog
 * downloads the file with PublicClass.HttpDownloadFile on a worker thread, shows its progress
 * callback, sets DownloadSuccess and closes itself.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace WeightDetection
{
    public partial class FrmUpdateProgress : Form
    {
        private string _url;
        private string _filePath;

        public bool DownloadSuccess { get; private set; }

        public FrmUpdateProgress()
        {
            InitializeComponent();
        }

        public void SetDownloadInfo(string url, string filePath, string version)
        {
            _url = url;
            _filePath = filePath;
            lblInfo.Text = "正在下载新版本 " + version + " ...";
        }

        private async void FrmUpdateProgress_Shown(object sender, EventArgs e)
        {
            // 进度回调来自工作线程，经 Progress 回到界面线程
            IProgress<(long, long)> progress = new Progress<(long current, long total)>(p => ShowProgress(p.current, p.total));
            string path = await Task.Run(() => PublicClass.HttpDownloadFile(_url, _filePath, (current, total) => progress.Report((current, total))));
            DownloadSuccess = !string.IsNullOrEmpty(path);
            Close();
        }

        private void ShowProgress(long current, long total)
        {
            int percent = total > 0 ? (int)Math.Max(0, Math.Min(100, current * 100 / total)) : 0;
            if (IsDisposed || percent == progressBar1.Value)
                return;
            progressBar1.Value = percent;
            lblProgress.Text = percent + "%  (" + current / 1024 + " KB / " + total / 1024 + " KB)";
        }
    }
}
