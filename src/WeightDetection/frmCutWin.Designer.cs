using Sunny.UI;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    partial class frmCutWin
    {
        #region Windows Form Designer generated code

        /// <summary>
        ///  Required method for Designer support - do not modify
        ///  the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            tableLayoutPanel1 = new TableLayoutPanel();
            uiPanel1 = new UIPanel();
            uiLabel2 = new UILabel();
            txtJobId = new UITextBox();
            panelPLC = new UIPanel();
            swAxis1 = new UISwitch();
            swAxis2 = new UISwitch();
            btSettings = new UISymbolButton();
            uiSymbolButton4 = new UISymbolButton();
            tableLayoutPanel2 = new TableLayoutPanel();
            lblcompanyname = new UILabel();
            lbldyeitemname = new UILabel();
            lbldyeitemspec = new UILabel();
            lbldyeitemweight = new UILabel();
            lbldyeitemtemper = new UILabel();
            lblexpgoodscount = new UILabel();
            flpPartList = new UIFlowLayoutPanel();
            uiPanel2 = new UIPanel();
            tableLayoutPanel3 = new TableLayoutPanel();
            uiLabel1 = new UILabel();
            lblSpec = new UILabel();
            uiLabel11 = new UILabel();
            txtItemName = new UITextBox();
            uiLabel12 = new UILabel();
            txtCheckId = new UITextBox();
            uiLabel3 = new UILabel();
            txtBatch = new UITextBox();
            uiLabel16 = new UILabel();
            txtViewCount = new UITextBox();
            uiLabel15 = new UILabel();
            txtRemark = new UITextBox();
            uiSymbolButton1 = new UISymbolButton();
            uiSymbolButton3 = new UISymbolButton();
            btnSave = new UISymbolButton();
            btnPrint = new UISymbolButton();
            btPrintedListDelete = new UISymbolButton();
            uiLabel18 = new UILabel();
            dgvPrintedList = new UIDataGridView();
            colId = new DataGridViewTextBoxColumn();
            colFabricId = new DataGridViewTextBoxColumn();
            colPartCode = new DataGridViewTextBoxColumn();
            colBatch = new DataGridViewTextBoxColumn();
            colMeters = new DataGridViewTextBoxColumn();
            colRemark = new DataGridViewTextBoxColumn();
            pnJobIdQuery = new UIPanel();
            dgvJobList = new UIDataGridView();
            Column1 = new DataGridViewTextBoxColumn();
            Column2 = new DataGridViewTextBoxColumn();
            Column3 = new DataGridViewTextBoxColumn();
            Column4 = new DataGridViewTextBoxColumn();
            Column5 = new DataGridViewTextBoxColumn();
            Column6 = new DataGridViewTextBoxColumn();
            Column7 = new DataGridViewTextBoxColumn();
            Column8 = new DataGridViewTextBoxColumn();
            Column9 = new DataGridViewTextBoxColumn();
            uiSymbolButton2 = new UISymbolButton();
            timerModbus = new Timer(components);
            tableLayoutPanel1.SuspendLayout();
            uiPanel1.SuspendLayout();
            panelPLC.SuspendLayout();
            tableLayoutPanel2.SuspendLayout();
            uiPanel2.SuspendLayout();
            tableLayoutPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvPrintedList).BeginInit();
            pnJobIdQuery.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvJobList).BeginInit();
            SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            tableLayoutPanel1.ColumnCount = 1;
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tableLayoutPanel1.Controls.Add(uiPanel1, 0, 0);
            tableLayoutPanel1.Controls.Add(tableLayoutPanel2, 0, 1);
            tableLayoutPanel1.Controls.Add(flpPartList, 0, 2);
            tableLayoutPanel1.Controls.Add(uiPanel2, 0, 3);
            tableLayoutPanel1.Dock = DockStyle.Fill;
            tableLayoutPanel1.Location = new Point(0, 35);
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            tableLayoutPanel1.RowCount = 4;
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 56F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 70F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 35F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 65F));
            tableLayoutPanel1.Size = new Size(1280, 765);
            tableLayoutPanel1.TabIndex = 0;
            // 
            // uiPanel1
            // 
            uiPanel1.Controls.Add(uiLabel2);
            uiPanel1.Controls.Add(txtJobId);
            uiPanel1.Controls.Add(panelPLC);
            uiPanel1.Controls.Add(uiSymbolButton4);
            uiPanel1.Controls.Add(btSettings);
            uiPanel1.Dock = DockStyle.Fill;
            uiPanel1.Font = new Font("宋体", 12F);
            uiPanel1.Name = "uiPanel1";
            uiPanel1.TabIndex = 0;
            // 
            // uiLabel2
            // 
            uiLabel2.Font = new Font("宋体", 12F);
            uiLabel2.Location = new Point(10, 14);
            uiLabel2.Name = "uiLabel2";
            uiLabel2.Size = new Size(70, 26);
            uiLabel2.Text = "工单号:";
            uiLabel2.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // txtJobId
            // 
            txtJobId.Font = new Font("宋体", 12F);
            txtJobId.Location = new Point(85, 12);
            txtJobId.Name = "txtJobId";
            txtJobId.ReadOnly = true;
            txtJobId.Size = new Size(220, 29);
            txtJobId.TabIndex = 0;
            // 
            // panelPLC
            // 
            panelPLC.Controls.Add(swAxis1);
            panelPLC.Controls.Add(swAxis2);
            panelPLC.FillColor = Color.LightCoral;
            panelPLC.Location = new Point(330, 6);
            panelPLC.Name = "panelPLC";
            panelPLC.RectColor = Color.Red;
            panelPLC.Size = new Size(200, 44);
            panelPLC.TabIndex = 1;
            // 
            // swAxis1
            // 
            swAxis1.ActiveText = "轴1开";
            swAxis1.Enabled = false;
            swAxis1.InActiveText = "轴1";
            swAxis1.Location = new Point(8, 6);
            swAxis1.Name = "swAxis1";
            swAxis1.Size = new Size(88, 32);
            swAxis1.TabIndex = 0;
            // 
            // swAxis2
            // 
            swAxis2.ActiveText = "轴2开";
            swAxis2.Enabled = false;
            swAxis2.InActiveText = "轴2";
            swAxis2.Location = new Point(104, 6);
            swAxis2.Name = "swAxis2";
            swAxis2.Size = new Size(88, 32);
            swAxis2.TabIndex = 1;
            // 
            // uiSymbolButton4
            // 
            uiSymbolButton4.Font = new Font("宋体", 12F);
            uiSymbolButton4.Location = new Point(560, 8);
            uiSymbolButton4.Name = "uiSymbolButton4";
            uiSymbolButton4.Size = new Size(120, 40);
            uiSymbolButton4.Symbol = 61487;
            uiSymbolButton4.TabIndex = 2;
            uiSymbolButton4.Text = "打印模板";
            uiSymbolButton4.Click += uiSymbolButton4_Click;
            // 
            // btSettings
            // 
            btSettings.Font = new Font("宋体", 12F);
            btSettings.Location = new Point(690, 8);
            btSettings.Name = "btSettings";
            btSettings.Size = new Size(100, 40);
            btSettings.Symbol = 61459;
            btSettings.TabIndex = 3;
            btSettings.Text = "设置";
            btSettings.Click += btSettings_Click;
            // 
            // tableLayoutPanel2
            // 
            tableLayoutPanel2.ColumnCount = 3;
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.3F));
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.3F));
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.4F));
            tableLayoutPanel2.Controls.Add(lblcompanyname, 0, 0);
            tableLayoutPanel2.Controls.Add(lbldyeitemname, 1, 0);
            tableLayoutPanel2.Controls.Add(lbldyeitemspec, 2, 0);
            tableLayoutPanel2.Controls.Add(lbldyeitemweight, 0, 1);
            tableLayoutPanel2.Controls.Add(lbldyeitemtemper, 1, 1);
            tableLayoutPanel2.Controls.Add(lblexpgoodscount, 2, 1);
            tableLayoutPanel2.Dock = DockStyle.Fill;
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            tableLayoutPanel2.RowCount = 2;
            tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            tableLayoutPanel2.TabIndex = 1;
            foreach (UILabel label in new[] { lblcompanyname, lbldyeitemname, lbldyeitemspec, lbldyeitemweight, lbldyeitemtemper, lblexpgoodscount })
            {
                label.Dock = DockStyle.Fill;
                label.Font = new Font("宋体", 12F);
                label.TextAlign = ContentAlignment.MiddleLeft;
            }
            lblcompanyname.Name = "lblcompanyname";
            lblcompanyname.Text = "切割程序号:";
            lbldyeitemname.Name = "lbldyeitemname";
            lbldyeitemname.Text = "项目名称:";
            lbldyeitemspec.Name = "lbldyeitemspec";
            lbldyeitemspec.Text = "面料零件号:";
            lbldyeitemweight.Name = "lbldyeitemweight";
            lbldyeitemweight.Text = "层数:";
            lbldyeitemtemper.Name = "lbldyeitemtemper";
            lbldyeitemtemper.Text = "工艺:";
            lblexpgoodscount.Name = "lblexpgoodscount";
            lblexpgoodscount.Text = "切割次数:";
            // 
            // flpPartList
            // 
            flpPartList.AutoScroll = true;
            flpPartList.Dock = DockStyle.Fill;
            flpPartList.Name = "flpPartList";
            flpPartList.TabIndex = 2;
            // 
            // uiPanel2
            // 
            uiPanel2.Controls.Add(dgvPrintedList);
            uiPanel2.Controls.Add(uiLabel18);
            uiPanel2.Controls.Add(tableLayoutPanel3);
            uiPanel2.Dock = DockStyle.Fill;
            uiPanel2.Font = new Font("宋体", 12F);
            uiPanel2.Name = "uiPanel2";
            uiPanel2.TabIndex = 3;
            // 
            // tableLayoutPanel3
            // 
            tableLayoutPanel3.ColumnCount = 6;
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 90F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 90F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 130F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 130F));
            tableLayoutPanel3.Controls.Add(uiLabel1, 0, 0);
            tableLayoutPanel3.Controls.Add(lblSpec, 1, 0);
            tableLayoutPanel3.Controls.Add(uiLabel11, 2, 0);
            tableLayoutPanel3.Controls.Add(txtItemName, 3, 0);
            tableLayoutPanel3.Controls.Add(uiSymbolButton1, 4, 0);
            tableLayoutPanel3.Controls.Add(uiSymbolButton3, 5, 0);
            tableLayoutPanel3.Controls.Add(uiLabel12, 0, 1);
            tableLayoutPanel3.Controls.Add(txtCheckId, 1, 1);
            tableLayoutPanel3.Controls.Add(uiLabel3, 2, 1);
            tableLayoutPanel3.Controls.Add(txtBatch, 3, 1);
            tableLayoutPanel3.Controls.Add(btnSave, 4, 1);
            tableLayoutPanel3.Controls.Add(btnPrint, 5, 1);
            tableLayoutPanel3.Controls.Add(uiLabel16, 0, 2);
            tableLayoutPanel3.Controls.Add(txtViewCount, 1, 2);
            tableLayoutPanel3.Controls.Add(uiLabel15, 2, 2);
            tableLayoutPanel3.Controls.Add(txtRemark, 3, 2);
            tableLayoutPanel3.Controls.Add(btPrintedListDelete, 4, 2);
            tableLayoutPanel3.Dock = DockStyle.Top;
            tableLayoutPanel3.Name = "tableLayoutPanel3";
            tableLayoutPanel3.RowCount = 3;
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Absolute, 46F));
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Absolute, 46F));
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Absolute, 46F));
            tableLayoutPanel3.Size = new Size(1270, 140);
            tableLayoutPanel3.TabIndex = 0;
            foreach (Control field in new Control[] { uiLabel1, lblSpec, uiLabel11, txtItemName, uiLabel12, txtCheckId, uiLabel3, txtBatch, uiLabel16, txtViewCount, uiLabel15, txtRemark })
            {
                field.Dock = DockStyle.Fill;
                field.Font = new Font("宋体", 12F);
            }
            uiLabel1.Name = "uiLabel1";
            uiLabel1.Text = "切割号:";
            uiLabel1.TextAlign = ContentAlignment.MiddleRight;
            lblSpec.Name = "lblSpec";
            lblSpec.Text = "";
            lblSpec.TextAlign = ContentAlignment.MiddleLeft;
            uiLabel11.Name = "uiLabel11";
            uiLabel11.Text = "品名:";
            uiLabel11.TextAlign = ContentAlignment.MiddleRight;
            txtItemName.Name = "txtItemName";
            txtItemName.TabIndex = 1;
            uiLabel12.Name = "uiLabel12";
            uiLabel12.Text = "检验号:";
            uiLabel12.TextAlign = ContentAlignment.MiddleRight;
            txtCheckId.Name = "txtCheckId";
            txtCheckId.TabIndex = 2;
            uiLabel3.Name = "uiLabel3";
            uiLabel3.Text = "缸号:";
            uiLabel3.TextAlign = ContentAlignment.MiddleRight;
            txtBatch.Name = "txtBatch";
            txtBatch.TabIndex = 3;
            uiLabel16.Name = "uiLabel16";
            uiLabel16.Text = "码数:";
            uiLabel16.TextAlign = ContentAlignment.MiddleRight;
            txtViewCount.Name = "txtViewCount";
            txtViewCount.TabIndex = 4;
            uiLabel15.Name = "uiLabel15";
            uiLabel15.Text = "面料条码:";
            uiLabel15.TextAlign = ContentAlignment.MiddleRight;
            txtRemark.Name = "txtRemark";
            txtRemark.TabIndex = 5;
            txtRemark.KeyPress += txtRemark_KeyPress;
            foreach (UISymbolButton button in new[] { uiSymbolButton1, uiSymbolButton3, btnSave, btnPrint, btPrintedListDelete })
            {
                button.Dock = DockStyle.Fill;
                button.Font = new Font("宋体", 12F);
            }
            // 
            // uiSymbolButton1
            // 
            uiSymbolButton1.FillColor = Color.FromArgb(22, 163, 74);
            uiSymbolButton1.Name = "uiSymbolButton1";
            uiSymbolButton1.Symbol = 61515;
            uiSymbolButton1.TabIndex = 6;
            uiSymbolButton1.Text = "切割开始";
            uiSymbolButton1.Click += uiSymbolButton1_Click;
            // 
            // uiSymbolButton3
            // 
            uiSymbolButton3.FillColor = Color.FromArgb(79, 70, 229);
            uiSymbolButton3.Name = "uiSymbolButton3";
            uiSymbolButton3.Symbol = 61452;
            uiSymbolButton3.TabIndex = 7;
            uiSymbolButton3.Text = "切割完成";
            uiSymbolButton3.Click += uiSymbolButton3_Click;
            // 
            // btnSave
            // 
            btnSave.Name = "btnSave";
            btnSave.Symbol = 61639;
            btnSave.TabIndex = 8;
            btnSave.Text = "保存面料";
            btnSave.Click += btnSave_Click;
            // 
            // btnPrint
            // 
            btnPrint.Name = "btnPrint";
            btnPrint.Symbol = 61487;
            btnPrint.TabIndex = 9;
            btnPrint.Text = "打印";
            btnPrint.Click += btnPrint_Click;
            // 
            // btPrintedListDelete
            // 
            btPrintedListDelete.FillColor = Color.FromArgb(220, 38, 38);
            btPrintedListDelete.Name = "btPrintedListDelete";
            btPrintedListDelete.Symbol = 61453;
            btPrintedListDelete.TabIndex = 10;
            btPrintedListDelete.Text = "删除";
            btPrintedListDelete.Click += btPrintedListDelete_Click;
            // 
            // uiLabel18
            // 
            uiLabel18.Dock = DockStyle.Top;
            uiLabel18.Font = new Font("宋体", 12F, FontStyle.Bold);
            uiLabel18.Name = "uiLabel18";
            uiLabel18.Size = new Size(1270, 30);
            uiLabel18.Text = "上架面料列表";
            uiLabel18.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // dgvPrintedList
            // 
            dgvPrintedList.AllowUserToAddRows = false;
            dgvPrintedList.AllowUserToDeleteRows = false;
            dgvPrintedList.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dgvPrintedList.BackgroundColor = Color.White;
            dgvPrintedList.ColumnHeadersHeight = 32;
            dgvPrintedList.Columns.AddRange(new DataGridViewColumn[] { colId, colFabricId, colPartCode, colBatch, colMeters, colRemark });
            dgvPrintedList.Dock = DockStyle.Fill;
            dgvPrintedList.Font = new Font("宋体", 12F);
            dgvPrintedList.MultiSelect = false;
            dgvPrintedList.Name = "dgvPrintedList";
            dgvPrintedList.ReadOnly = true;
            dgvPrintedList.RowHeadersVisible = false;
            dgvPrintedList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvPrintedList.TabIndex = 11;
            colId.HeaderText = "ID";
            colId.Name = "colId";
            colFabricId.HeaderText = "面料ID";
            colFabricId.Name = "colFabricId";
            colPartCode.HeaderText = "面料零件号";
            colPartCode.Name = "colPartCode";
            colBatch.HeaderText = "缸号";
            colBatch.Name = "colBatch";
            colMeters.HeaderText = "米数";
            colMeters.Name = "colMeters";
            colRemark.HeaderText = "备注";
            colRemark.Name = "colRemark";
            // 
            // pnJobIdQuery
            // 
            pnJobIdQuery.Controls.Add(dgvJobList);
            pnJobIdQuery.Controls.Add(uiSymbolButton2);
            pnJobIdQuery.Location = new Point(85, 85);
            pnJobIdQuery.Name = "pnJobIdQuery";
            pnJobIdQuery.Size = new Size(900, 400);
            pnJobIdQuery.TabIndex = 1;
            pnJobIdQuery.Visible = false;
            // 
            // dgvJobList
            // 
            dgvJobList.AllowUserToAddRows = false;
            dgvJobList.AllowUserToDeleteRows = false;
            dgvJobList.BackgroundColor = Color.White;
            dgvJobList.Columns.AddRange(new DataGridViewColumn[] { Column1, Column2, Column3, Column4, Column5, Column6, Column7, Column8, Column9 });
            dgvJobList.Dock = DockStyle.Fill;
            dgvJobList.Name = "dgvJobList";
            dgvJobList.ReadOnly = true;
            dgvJobList.RowHeadersVisible = false;
            dgvJobList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvJobList.TabIndex = 0;
            Column1.HeaderText = "工单号";
            Column1.Name = "Column1";
            Column2.HeaderText = "切割程序号";
            Column2.Name = "Column2";
            Column3.HeaderText = "项目名称";
            Column3.Name = "Column3";
            Column4.HeaderText = "规格";
            Column4.Name = "Column4";
            Column5.HeaderText = "层数";
            Column5.Name = "Column5";
            Column6.HeaderText = "工艺";
            Column6.Name = "Column6";
            Column7.HeaderText = "切割次数";
            Column7.Name = "Column7";
            Column8.HeaderText = "开单日期";
            Column8.Name = "Column8";
            Column9.HeaderText = "状态";
            Column9.Name = "Column9";
            // 
            // uiSymbolButton2
            // 
            uiSymbolButton2.Dock = DockStyle.Bottom;
            uiSymbolButton2.Font = new Font("宋体", 12F);
            uiSymbolButton2.Name = "uiSymbolButton2";
            uiSymbolButton2.Size = new Size(900, 40);
            uiSymbolButton2.Symbol = 61453;
            uiSymbolButton2.TabIndex = 1;
            uiSymbolButton2.Text = "关闭";
            // 
            // timerModbus
            // 
            timerModbus.Interval = 1000;
            // 
            // frmCutWin
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(1280, 800);
            Controls.Add(pnJobIdQuery);
            Controls.Add(tableLayoutPanel1);
            Font = new Font("宋体", 12F);
            Name = "frmCutWin";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "切割程序";
            WindowState = FormWindowState.Maximized;
            FormClosing += frmCutWin_FormClosing;
            Load += frmCutWin_Load;
            tableLayoutPanel1.ResumeLayout(false);
            uiPanel1.ResumeLayout(false);
            panelPLC.ResumeLayout(false);
            tableLayoutPanel2.ResumeLayout(false);
            uiPanel2.ResumeLayout(false);
            tableLayoutPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgvPrintedList).EndInit();
            pnJobIdQuery.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgvJobList).EndInit();
            ResumeLayout(false);
        }

        #endregion

        private DataGridViewTextBoxColumn colId;
        private DataGridViewTextBoxColumn colFabricId;
        private DataGridViewTextBoxColumn colPartCode;
        private DataGridViewTextBoxColumn colBatch;
        private DataGridViewTextBoxColumn colMeters;
        private DataGridViewTextBoxColumn colRemark;
    }
}
