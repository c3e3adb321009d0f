namespace WeightDetection
{
    partial class frmReport
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmReport));
            this.fDataGridView1 = new FDataGridView();
            this.toolsPanel = new Sunny.UI.UIFlowLayoutPanel();
            this.btnCut = new Sunny.UI.UISymbolButton();
            this.btnCheck = new Sunny.UI.UISymbolButton();
            this.btnMaintenance = new Sunny.UI.UISymbolButton();
            this.btnTraceRecord = new Sunny.UI.UISymbolButton();
            this.btnDevStatus = new Sunny.UI.UISymbolButton();
            this.SuspendLayout();
            // 
            // fDataGridView1
            // 
            this.fDataGridView1.ColumnApiUrl = null;
            this.fDataGridView1.DataApiUrl = null;
            this.fDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fDataGridView1.Location = new System.Drawing.Point(0, 60);
            this.fDataGridView1.Margin = new System.Windows.Forms.Padding(7, 9, 7, 9);
            this.fDataGridView1.Name = "fDataGridView1";
            this.fDataGridView1.QueryApiUrl = null;
            this.fDataGridView1.Size = new System.Drawing.Size(1345, 652);
            this.fDataGridView1.TabIndex = 3;
            // 
            // toolsPanel
            // 
            this.toolsPanel.AutoSize = true;
            this.toolsPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.toolsPanel.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.toolsPanel.Location = new System.Drawing.Point(0, 0);
            this.toolsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.toolsPanel.MinimumSize = new System.Drawing.Size(1, 1);
            this.toolsPanel.Name = "toolsPanel";
            this.toolsPanel.Padding = new System.Windows.Forms.Padding(20, 15, 20, 15);
            this.toolsPanel.ShowText = false;
            this.toolsPanel.Size = new System.Drawing.Size(1345, 60);
            this.toolsPanel.TabIndex = 4;
            this.toolsPanel.Text = null;
            this.toolsPanel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            this.toolsPanel.WrapContents = false;
            // 
            // btnCut
            // 
            this.btnCut.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCut.MinimumSize = new System.Drawing.Size(1, 1);
            this.btnCut.Name = "btnCut";
            this.btnCut.Size = new System.Drawing.Size(100, 40);
            this.btnCut.TabIndex = 0;
            this.btnCut.Text = "切割";
            this.btnCut.Symbol = 61515;
            this.btnCut.SymbolColor = System.Drawing.Color.White;
            this.btnCut.SymbolHoverColor = System.Drawing.Color.White;
            this.btnCut.SymbolPressColor = System.Drawing.Color.White;
            this.btnCut.SymbolSelectedColor = System.Drawing.Color.White;
            this.btnCut.Margin = new System.Windows.Forms.Padding(8, 12, 8, 12);
            this.btnCut.Click += new System.EventHandler(this.btnCut_Click);
            // 
            // btnCheck
            // 
            this.btnCheck.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCheck.MinimumSize = new System.Drawing.Size(1, 1);
            this.btnCheck.Name = "btnCheck";
            this.btnCheck.Size = new System.Drawing.Size(100, 40);
            this.btnCheck.TabIndex = 1;
            this.btnCheck.Text = "检验";
            this.btnCheck.Symbol = 61528;
            this.btnCheck.SymbolColor = System.Drawing.Color.White;
            this.btnCheck.SymbolHoverColor = System.Drawing.Color.White;
            this.btnCheck.SymbolPressColor = System.Drawing.Color.White;
            this.btnCheck.SymbolSelectedColor = System.Drawing.Color.White;
            this.btnCheck.Margin = new System.Windows.Forms.Padding(8, 12, 8, 12);
            this.btnCheck.Click += new System.EventHandler(this.btnCheck_Click);
            // 
            // btnMaintenance
            // 
            this.btnMaintenance.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnMaintenance.MinimumSize = new System.Drawing.Size(1, 1);
            this.btnMaintenance.Name = "btnMaintenance";
            this.btnMaintenance.Size = new System.Drawing.Size(100, 40);
            this.btnMaintenance.TabIndex = 2;
            this.btnMaintenance.Text = "设备维保";
            this.btnMaintenance.Symbol = 61508;
            this.btnMaintenance.SymbolColor = System.Drawing.Color.White;
            this.btnMaintenance.SymbolHoverColor = System.Drawing.Color.White;
            this.btnMaintenance.SymbolPressColor = System.Drawing.Color.White;
            this.btnMaintenance.SymbolSelectedColor = System.Drawing.Color.White;
            this.btnMaintenance.Margin = new System.Windows.Forms.Padding(8, 12, 8, 12);
            this.btnMaintenance.Click += new System.EventHandler(this.btnMaintenance_Click);
            // 
            // btnTraceRecord
            // 
            this.btnTraceRecord.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnTraceRecord.MinimumSize = new System.Drawing.Size(1, 1);
            this.btnTraceRecord.Name = "btnTraceRecord";
            this.btnTraceRecord.Size = new System.Drawing.Size(100, 40);
            this.btnTraceRecord.TabIndex = 3;
            this.btnTraceRecord.Text = "追溯记录";
            this.btnTraceRecord.Symbol = 61509;
            this.btnTraceRecord.SymbolColor = System.Drawing.Color.White;
            this.btnTraceRecord.SymbolHoverColor = System.Drawing.Color.White;
            this.btnTraceRecord.SymbolPressColor = System.Drawing.Color.White;
            this.btnTraceRecord.SymbolSelectedColor = System.Drawing.Color.White;
            this.btnTraceRecord.Margin = new System.Windows.Forms.Padding(8, 12, 8, 12);
            this.btnTraceRecord.Click += new System.EventHandler(this.btnTraceRecord_Click);
            // 
            // btnDevStatus
            // 
            this.btnDevStatus.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnDevStatus.FillColor = System.Drawing.Color.FromArgb(22, 163, 74);
            this.btnDevStatus.FillColor2 = System.Drawing.Color.FromArgb(22, 163, 74);
            this.btnDevStatus.FillHoverColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.FillPressColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.FillSelectedColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDevStatus.MinimumSize = new System.Drawing.Size(1, 1);
            this.btnDevStatus.Name = "btnDevStatus";
            this.btnDevStatus.Radius = 10;
            this.btnDevStatus.RectColor = System.Drawing.Color.FromArgb(22, 163, 74);
            this.btnDevStatus.RectHoverColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.RectPressColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.RectSelectedColor = System.Drawing.Color.FromArgb(21, 128, 61);
            this.btnDevStatus.Size = new System.Drawing.Size(100, 40);
            this.btnDevStatus.Symbol = 61522;
            this.btnDevStatus.SymbolColor = System.Drawing.Color.White;
            this.btnDevStatus.SymbolHoverColor = System.Drawing.Color.White;
            this.btnDevStatus.SymbolPressColor = System.Drawing.Color.White;
            this.btnDevStatus.SymbolSelectedColor = System.Drawing.Color.White;
            this.btnDevStatus.TabIndex = 5;
            this.btnDevStatus.Text = "设备";
            this.btnDevStatus.TipsFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDevStatus.Margin = new System.Windows.Forms.Padding(8, 12, 8, 12);
            this.btnDevStatus.Click += new System.EventHandler(this.BtnDevStatus_Click);
            this.btnDevStatus.MouseDown += new System.Windows.Forms.MouseEventHandler(this.BtnDevStatus_MouseDown);
            // 
            // frmReport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1345, 682);
            this.Controls.Add(this.fDataGridView1);
            this.Controls.Add(this.toolsPanel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmReport";
            this.Text = "工单列表";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmReport_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private FDataGridView fDataGridView1;
        private Sunny.UI.UIFlowLayoutPanel toolsPanel;
        private Sunny.UI.UISymbolButton btnCut;
        private Sunny.UI.UISymbolButton btnCheck;
        private Sunny.UI.UISymbolButton btnMaintenance;
        private Sunny.UI.UISymbolButton btnTraceRecord;
        private Sunny.UI.UISymbolButton btnDevStatus;
    }
}
