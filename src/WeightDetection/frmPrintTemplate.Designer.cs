using Sunny.UI;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    partial class frmPrintTemplate
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            uiLabel1 = new UILabel();
            lblCurrent = new UILabel();
            uiLabel2 = new UILabel();
            cmbFileType = new UIComboBox();
            uiLabel3 = new UILabel();
            txtItemId = new UITextBox();
            btnDownload = new UISymbolButton();
            btnClose = new UISymbolButton();
            SuspendLayout();
            // 
            // uiLabel1
            // 
            uiLabel1.Location = new Point(20, 50);
            uiLabel1.Name = "uiLabel1";
            uiLabel1.Size = new Size(110, 30);
            uiLabel1.Text = "当前模板:";
            uiLabel1.TextAlign = ContentAlignment.MiddleRight;
            // 
            // lblCurrent
            // 
            lblCurrent.Location = new Point(140, 50);
            lblCurrent.Name = "lblCurrent";
            lblCurrent.Size = new Size(300, 30);
            lblCurrent.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // uiLabel2
            // 
            uiLabel2.Location = new Point(20, 95);
            uiLabel2.Name = "uiLabel2";
            uiLabel2.Size = new Size(110, 30);
            uiLabel2.Text = "模板类型:";
            uiLabel2.TextAlign = ContentAlignment.MiddleRight;
            // 
            // cmbFileType
            // 
            cmbFileType.DropDownStyle = UIDropDownStyle.DropDownList;
            cmbFileType.Location = new Point(140, 95);
            cmbFileType.Name = "cmbFileType";
            cmbFileType.Size = new Size(200, 29);
            cmbFileType.TabIndex = 0;
            // 
            // uiLabel3
            // 
            uiLabel3.Location = new Point(20, 140);
            uiLabel3.Name = "uiLabel3";
            uiLabel3.Size = new Size(110, 30);
            uiLabel3.Text = "品名ID:";
            uiLabel3.TextAlign = ContentAlignment.MiddleRight;
            // 
            // txtItemId
            // 
            txtItemId.Location = new Point(140, 140);
            txtItemId.Name = "txtItemId";
            txtItemId.Size = new Size(200, 29);
            txtItemId.TabIndex = 1;
            // 
            // btnDownload
            // 
            btnDownload.Location = new Point(140, 195);
            btnDownload.Name = "btnDownload";
            btnDownload.Size = new Size(140, 40);
            btnDownload.Symbol = 61465;
            btnDownload.TabIndex = 2;
            btnDownload.Text = "下载并使用";
            btnDownload.Click += btnDownload_Click;
            // 
            // btnClose
            // 
            btnClose.Location = new Point(300, 195);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(110, 40);
            btnClose.Symbol = 61453;
            btnClose.TabIndex = 3;
            btnClose.Text = "关闭";
            btnClose.Click += btnClose_Click;
            // 
            // frmPrintTemplate
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(470, 260);
            Controls.Add(uiLabel1);
            Controls.Add(lblCurrent);
            Controls.Add(uiLabel2);
            Controls.Add(cmbFileType);
            Controls.Add(uiLabel3);
            Controls.Add(txtItemId);
            Controls.Add(btnDownload);
            Controls.Add(btnClose);
            Font = new Font("宋体", 12F);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmPrintTemplate";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "打印模板";
            ResumeLayout(false);
        }

        #endregion

        private UILabel uiLabel1;
        private UILabel lblCurrent;
        private UILabel uiLabel2;
        private UIComboBox cmbFileType;
        private UILabel uiLabel3;
        private UITextBox txtItemId;
        private UISymbolButton btnDownload;
        private UISymbolButton btnClose;
    }
}
