/*
 * Downloads a print template, either for an item, which needs an item id, or for the company. It
 * is stored as a .grf file in the 打印模板 folder under the program directory and made the current
 * template, which updateDataTxt saves. The stored name has no extension, since PrintBill adds it.
 */
using Sunny.UI;
using System;
using System.IO;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 打印模板：按品名（或公司）下载打印模板到“打印模板”文件夹，并设为当前打印模板
    /// </summary>
    public partial class frmPrintTemplate : UIForm
    {
        public frmPrintTemplate()
        {
            InitializeComponent();
            cmbFileType.Items.AddRange(new object[] { "品名模板", "公司模板" });
            cmbFileType.SelectedIndex = 0;
            lblCurrent.Text = PublicClass.dataEntity?.PrintTemplateName ?? "";
        }

        private void btnDownload_Click(object sender, EventArgs e)
        {
            // Index 1 means company and anything else means item. The company type skips the id
            // check, and the id text is sent as typed.
            string fileType = cmbFileType.SelectedIndex == 1 ? "company" : "item";
            string itemId = txtItemId.Text.Trim();
            if (fileType == "item" && string.IsNullOrEmpty(itemId))
            {
                this.ShowErrorDialog2("请输入品名ID！");
                return;
            }

            var response = PublicClass.GetItemPrintTemplate(itemId, fileType);
            if (response == null || response.code != "0" || response.data == null || string.IsNullOrEmpty(response.data.fileName))
            {
                this.ShowErrorDialog2("获取打印模板失败：" + (response?.msg ?? "未找到模板"));
                return;
            }

            // PrintBill 读取 打印模板\<PrintTemplateName>.grf
            string templateName = Path.GetFileNameWithoutExtension(response.data.fileName);
            // The extension is forced to .grf. For example, a server file "A.grf" becomes
            // templateName "A" and the path …\打印模板\A.grf.
            string fullPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "打印模板", templateName + ".grf");
            if (!PublicClass.DownloadPrintTemplate(response.data.id, response.data.fileName, fullPath))
            {
                this.ShowErrorDialog2("下载打印模板失败，详细原因请查看日志");
                return;
            }

            // The setting changes only after a successful download, so a failure keeps the
            // previous template.
            PublicClass.dataEntity.PrintTemplateName = templateName;
            PublicClass.updateDataTxt();
            lblCurrent.Text = templateName;
            this.ShowSuccessTip("打印模板已下载并设为当前模板：" + templateName);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
