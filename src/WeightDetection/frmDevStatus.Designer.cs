namespace WeightDetection
{
    partial class frmDevStatus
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
            this.lblStatus = new System.Windows.Forms.Label();
            this.flpStatus = new System.Windows.Forms.FlowLayoutPanel();
            this.lblCall = new System.Windows.Forms.Label();
            this.flpCall = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // lblStatus
            // 
            this.lblStatus.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblStatus.Location = new System.Drawing.Point(10, 10);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(290, 30);
            this.lblStatus.TabIndex = 0;
            this.lblStatus.Text = "当前状态：";
            this.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // flpStatus
            // 
            this.flpStatus.AutoSize = true;
            this.flpStatus.Dock = System.Windows.Forms.DockStyle.Top;
            this.flpStatus.Location = new System.Drawing.Point(10, 40);
            this.flpStatus.Name = "flpStatus";
            this.flpStatus.Size = new System.Drawing.Size(290, 10);
            this.flpStatus.TabIndex = 1;
            // 
            // lblCall
            // 
            this.lblCall.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblCall.Location = new System.Drawing.Point(10, 50);
            this.lblCall.Name = "lblCall";
            this.lblCall.Size = new System.Drawing.Size(290, 30);
            this.lblCall.TabIndex = 2;
            this.lblCall.Text = "呼叫人员：";
            this.lblCall.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // flpCall
            // 
            this.flpCall.AutoSize = true;
            this.flpCall.Dock = System.Windows.Forms.DockStyle.Top;
            this.flpCall.Location = new System.Drawing.Point(10, 80);
            this.flpCall.Name = "flpCall";
            this.flpCall.Size = new System.Drawing.Size(290, 10);
            this.flpCall.TabIndex = 3;
            // 
            // frmDevStatus
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(310, 100);
            this.Controls.Add(this.flpCall);
            this.Controls.Add(this.lblCall);
            this.Controls.Add(this.flpStatus);
            this.Controls.Add(this.lblStatus);
            this.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.MaximizeBox = false;
            this.Name = "frmDevStatus";
            this.Padding = new System.Windows.Forms.Padding(10);
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "设备状态";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.FlowLayoutPanel flpStatus;
        private System.Windows.Forms.Label lblCall;
        private System.Windows.Forms.FlowLayoutPanel flpCall;
    }
}
