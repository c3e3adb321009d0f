using Sunny.UI;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    partial class frmSettings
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
            pgSettings = new PropertyGrid();
            pnButtons = new UIPanel();
            btnSave = new UISymbolButton();
            btnCancel = new UISymbolButton();
            pnButtons.SuspendLayout();
            SuspendLayout();
            // 
            // pgSettings
            // 
            pgSettings.Dock = DockStyle.Fill;
            pgSettings.Name = "pgSettings";
            pgSettings.PropertySort = PropertySort.Alphabetical;
            pgSettings.TabIndex = 0;
            pgSettings.ToolbarVisible = false;
            // 
            // pnButtons
            // 
            pnButtons.Controls.Add(btnSave);
            pnButtons.Controls.Add(btnCancel);
            pnButtons.Dock = DockStyle.Bottom;
            pnButtons.Name = "pnButtons";
            pnButtons.Size = new Size(600, 60);
            pnButtons.TabIndex = 1;
            // 
            // btnSave
            // 
            btnSave.Font = new Font("宋体", 12F);
            btnSave.Location = new Point(340, 10);
            btnSave.Name = "btnSave";
            btnSave.Size = new Size(110, 40);
            btnSave.Symbol = 61639;
            btnSave.TabIndex = 0;
            btnSave.Text = "保存";
            btnSave.Click += btnSave_Click;
            // 
            // btnCancel
            // 
            btnCancel.Font = new Font("宋体", 12F);
            btnCancel.Location = new Point(470, 10);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(110, 40);
            btnCancel.Symbol = 61453;
            btnCancel.TabIndex = 1;
            btnCancel.Text = "取消";
            btnCancel.Click += btnCancel_Click;
            // 
            // frmSettings
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(600, 640);
            Controls.Add(pgSettings);
            Controls.Add(pnButtons);
            Font = new Font("宋体", 12F);
            Name = "frmSettings";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "系统设置";
            pnButtons.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion

        private PropertyGrid pgSettings;
        private UIPanel pnButtons;
        private UISymbolButton btnSave;
        private UISymbolButton btnCancel;
    }
}
