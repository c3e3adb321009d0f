using Sunny.UI;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    partial class frmQRCode
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                components?.Dispose();
                qrImage?.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            picQRCode = new PictureBox();
            lblCutNo = new UILabel();
            btnPrint = new UISymbolButton();
            btnClose = new UISymbolButton();
            ((System.ComponentModel.ISupportInitialize)picQRCode).BeginInit();
            SuspendLayout();
            // 
            // picQRCode
            // 
            picQRCode.Location = new Point(60, 50);
            picQRCode.Name = "picQRCode";
            picQRCode.Size = new Size(260, 260);
            picQRCode.SizeMode = PictureBoxSizeMode.Zoom;
            picQRCode.TabIndex = 0;
            picQRCode.TabStop = false;
            // 
            // lblCutNo
            // 
            lblCutNo.Font = new Font("宋体", 14F, FontStyle.Bold);
            lblCutNo.Location = new Point(20, 320);
            lblCutNo.Name = "lblCutNo";
            lblCutNo.Size = new Size(340, 30);
            lblCutNo.TabIndex = 1;
            lblCutNo.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // btnPrint
            // 
            btnPrint.Font = new Font("宋体", 12F);
            btnPrint.Location = new Point(60, 365);
            btnPrint.Name = "btnPrint";
            btnPrint.Size = new Size(120, 40);
            btnPrint.Symbol = 61487;
            btnPrint.TabIndex = 2;
            btnPrint.Text = "打印";
            btnPrint.Click += btnPrint_Click;
            // 
            // btnClose
            // 
            btnClose.Font = new Font("宋体", 12F);
            btnClose.Location = new Point(200, 365);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(120, 40);
            btnClose.Symbol = 61453;
            btnClose.TabIndex = 3;
            btnClose.Text = "关闭";
            btnClose.Click += btnClose_Click;
            // 
            // frmQRCode
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(380, 425);
            Controls.Add(picQRCode);
            Controls.Add(lblCutNo);
            Controls.Add(btnPrint);
            Controls.Add(btnClose);
            Font = new Font("宋体", 12F);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmQRCode";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "切割程序号二维码";
            ((System.ComponentModel.ISupportInitialize)picQRCode).EndInit();
            ResumeLayout(false);
        }

        #endregion

        private PictureBox picQRCode;
        private UILabel lblCutNo;
        private UISymbolButton btnPrint;
        private UISymbolButton btnClose;
    }
}
