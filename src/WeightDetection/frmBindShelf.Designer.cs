namespace WeightDetection
{
    partial class frmBindShelf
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

        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBindShelf));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.lblStatus = new System.Windows.Forms.Label();
            this.cboProductLine = new System.Windows.Forms.ComboBox();
            this.lblProductLineTitle = new System.Windows.Forms.Label();
            this.btnCallAGV = new System.Windows.Forms.Button();
            this.btnComplete = new System.Windows.Forms.Button();
            this.dgvBoxList = new System.Windows.Forms.DataGridView();
            this.ColBarcode = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColAction = new System.Windows.Forms.DataGridViewButtonColumn();
            this.lblBoxBarcodeTitle = new System.Windows.Forms.Label();
            this.txtBoxBarcode = new System.Windows.Forms.TextBox();
            this.txtShelfNo = new System.Windows.Forms.TextBox();
            this.lblShelfTitle = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.dgvBindList = new System.Windows.Forms.DataGridView();
            this.ColBindCheck = new System.Windows.Forms.DataGridViewButtonColumn();
            this.ColShelfNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColProductLine = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColBoxCount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColBindTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnRefreshBind = new System.Windows.Forms.Button();
            this.lblBindTitle = new System.Windows.Forms.Label();
            this.tabPageReturn = new System.Windows.Forms.TabPage();
            this.lblReturnStatus = new System.Windows.Forms.Label();
            this.cboReturnProductLine = new System.Windows.Forms.ComboBox();
            this.lblReturnProductLineTitle = new System.Windows.Forms.Label();
            this.cboReturnReason = new System.Windows.Forms.ComboBox();
            this.lblReturnReasonTitle = new System.Windows.Forms.Label();
            this.btnCallAGVReturn = new System.Windows.Forms.Button();
            this.btnCompleteReturn = new System.Windows.Forms.Button();
            this.dgvReturnBoxList = new System.Windows.Forms.DataGridView();
            this.ColReturnBoxBarcode = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColReturnBoxQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColReturnBoxTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColReturnBoxAction = new System.Windows.Forms.DataGridViewButtonColumn();
            this.lblReturnBoxBarcodeTitle = new System.Windows.Forms.Label();
            this.txtReturnBoxBarcode = new System.Windows.Forms.TextBox();
            this.txtReturnQty = new System.Windows.Forms.TextBox();
            this.lblReturnQtyTitle = new System.Windows.Forms.Label();
            this.txtReturnShelfNo = new System.Windows.Forms.TextBox();
            this.lblReturnShelfTitle = new System.Windows.Forms.Label();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.dgvBindList2 = new System.Windows.Forms.DataGridView();
            this.ColBind2Check = new System.Windows.Forms.DataGridViewButtonColumn();
            this.ColBind2Shelf = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColBind2Line = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColBind2Count = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColBind2Time = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnRefreshBind2 = new System.Windows.Forms.Button();
            this.lblBind2Title = new System.Windows.Forms.Label();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.chkCallMaterial = new System.Windows.Forms.CheckBox();
            this.lblConfigProductLine = new System.Windows.Forms.Label();
            this.btnScan = new System.Windows.Forms.Button();
            this.txtScanBarcode = new System.Windows.Forms.TextBox();
            this.lblBarcodeTitle = new System.Windows.Forms.Label();
            this.lblTaskNo = new System.Windows.Forms.Label();
            this.txtTaskNo = new System.Windows.Forms.TextBox();
            this.lblTaskTitle = new System.Windows.Forms.Label();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.dgvTaskList = new System.Windows.Forms.DataGridView();
            this.ColCheck = new System.Windows.Forms.DataGridViewButtonColumn();
            this.ColTTaskNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColTProductLine = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColTMaterial = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColTQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColDelete = new System.Windows.Forms.DataGridViewButtonColumn();
            this.btnRefreshTask = new System.Windows.Forms.Button();
            this.lblTaskListTitle = new System.Windows.Forms.Label();
            this.lblScanStatus = new System.Windows.Forms.Label();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBoxList)).BeginInit();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBindList)).BeginInit();
            this.tabPageReturn.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvReturnBoxList)).BeginInit();
            this.tabPage5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBindList2)).BeginInit();
            this.tabPage4.SuspendLayout();
            this.tabPage3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTaskList)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPageReturn);
            this.tabControl1.Controls.Add(this.tabPage5);
            this.tabControl1.Controls.Add(this.tabPage4);
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.tabControl1.ItemSize = new System.Drawing.Size(100, 32);
            this.tabControl1.Location = new System.Drawing.Point(5, 10);
            this.tabControl1.Margin = new System.Windows.Forms.Padding(4);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(545, 726);
            this.tabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            this.tabControl1.TabIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // tabPage1
            // 
            this.tabPage1.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPage1.Controls.Add(this.lblStatus);
            this.tabPage1.Controls.Add(this.cboProductLine);
            this.tabPage1.Controls.Add(this.lblProductLineTitle);
            this.tabPage1.Controls.Add(this.btnCallAGV);
            this.tabPage1.Controls.Add(this.btnComplete);
            this.tabPage1.Controls.Add(this.dgvBoxList);
            this.tabPage1.Controls.Add(this.lblBoxBarcodeTitle);
            this.tabPage1.Controls.Add(this.txtBoxBarcode);
            this.tabPage1.Controls.Add(this.txtShelfNo);
            this.tabPage1.Controls.Add(this.lblShelfTitle);
            this.tabPage1.Location = new System.Drawing.Point(4, 36);
            this.tabPage1.Margin = new System.Windows.Forms.Padding(4);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Size = new System.Drawing.Size(537, 686);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "绑定";
            this.tabPage1.Resize += new System.EventHandler(this.tabPage1_Resize);
            // 
            // lblStatus
            // 
            this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblStatus.BackColor = System.Drawing.Color.White;
            this.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblStatus.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F);
            this.lblStatus.ForeColor = System.Drawing.Color.FromArgb(39, 174, 96);
            this.lblStatus.Location = new System.Drawing.Point(20, 565);
            this.lblStatus.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(492, 29);
            this.lblStatus.TabIndex = 6;
            this.lblStatus.Text = "  扫码枪: 已连接  |  已扫描: 0 盒  ";
            // 
            // cboProductLine
            // 
            this.cboProductLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboProductLine.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F);
            this.cboProductLine.FormattingEnabled = true;
            this.cboProductLine.Location = new System.Drawing.Point(121, 25);
            this.cboProductLine.Margin = new System.Windows.Forms.Padding(4);
            this.cboProductLine.Name = "cboProductLine";
            this.cboProductLine.Size = new System.Drawing.Size(407, 32);
            this.cboProductLine.TabIndex = 11;
            this.cboProductLine.SelectedIndexChanged += new System.EventHandler(this.cboProductLine_SelectedIndexChanged);
            // 
            // lblProductLineTitle
            // 
            this.lblProductLineTitle.AutoSize = true;
            this.lblProductLineTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.lblProductLineTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblProductLineTitle.Location = new System.Drawing.Point(21, 25);
            this.lblProductLineTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblProductLineTitle.Name = "lblProductLineTitle";
            this.lblProductLineTitle.Size = new System.Drawing.Size(61, 24);
            this.lblProductLineTitle.TabIndex = 10;
            this.lblProductLineTitle.Text = "产线号";
            // 
            // btnCallAGV
            // 
            this.btnCallAGV.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCallAGV.BackColor = System.Drawing.Color.FromArgb(230, 126, 34);
            this.btnCallAGV.Enabled = false;
            this.btnCallAGV.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCallAGV.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F, System.Drawing.FontStyle.Bold);
            this.btnCallAGV.ForeColor = System.Drawing.Color.White;
            this.btnCallAGV.Location = new System.Drawing.Point(287, 605);
            this.btnCallAGV.Margin = new System.Windows.Forms.Padding(4);
            this.btnCallAGV.Name = "btnCallAGV";
            this.btnCallAGV.Size = new System.Drawing.Size(240, 40);
            this.btnCallAGV.TabIndex = 5;
            this.btnCallAGV.Text = "  呼叫AGV  ";
            this.btnCallAGV.UseVisualStyleBackColor = false;
            this.btnCallAGV.Click += new System.EventHandler(this.btnCallAGV_Click);
            // 
            // btnComplete
            // 
            this.btnComplete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnComplete.BackColor = System.Drawing.Color.FromArgb(39, 174, 96);
            this.btnComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnComplete.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F, System.Drawing.FontStyle.Bold);
            this.btnComplete.ForeColor = System.Drawing.Color.White;
            this.btnComplete.Location = new System.Drawing.Point(20, 605);
            this.btnComplete.Margin = new System.Windows.Forms.Padding(4);
            this.btnComplete.Name = "btnComplete";
            this.btnComplete.Size = new System.Drawing.Size(240, 40);
            this.btnComplete.TabIndex = 4;
            this.btnComplete.Text = "  完成绑定  ";
            this.btnComplete.UseVisualStyleBackColor = false;
            this.btnComplete.Click += new System.EventHandler(this.btnCompleteBind_Click);
            // 
            // dgvBoxList
            // 
            this.dgvBoxList.AllowUserToAddRows = false;
            this.dgvBoxList.AllowUserToDeleteRows = false;
            this.dgvBoxList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvBoxList.BackgroundColor = System.Drawing.Color.White;
            this.dgvBoxList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvBoxList.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvBoxList.ColumnHeadersHeight = 29;
            this.dgvBoxList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColBarcode,
            this.ColTime,
            this.ColAction});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(232, 245, 233);
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvBoxList.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvBoxList.GridColor = System.Drawing.Color.FromArgb(220, 223, 228);
            this.dgvBoxList.Location = new System.Drawing.Point(25, 150);
            this.dgvBoxList.Margin = new System.Windows.Forms.Padding(4);
            this.dgvBoxList.Name = "dgvBoxList";
            this.dgvBoxList.ReadOnly = true;
            this.dgvBoxList.RowHeadersVisible = false;
            this.dgvBoxList.RowHeadersWidth = 51;
            this.dgvBoxList.RowTemplate.Height = 32;
            this.dgvBoxList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvBoxList.Size = new System.Drawing.Size(492, 398);
            this.dgvBoxList.TabIndex = 3;
            this.dgvBoxList.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvBoxList_CellContentClick);
            // 
            // ColBarcode
            // 
            this.ColBarcode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ColBarcode.HeaderText = "盒子条码";
            this.ColBarcode.MinimumWidth = 6;
            this.ColBarcode.Name = "ColBarcode";
            this.ColBarcode.ReadOnly = true;
            // 
            // ColTime
            // 
            this.ColTime.HeaderText = "扫描时间";
            this.ColTime.MinimumWidth = 6;
            this.ColTime.Name = "ColTime";
            this.ColTime.ReadOnly = true;
            this.ColTime.Width = 125;
            // 
            // ColAction
            // 
            this.ColAction.HeaderText = "操作";
            this.ColAction.MinimumWidth = 6;
            this.ColAction.Name = "ColAction";
            this.ColAction.ReadOnly = true;
            this.ColAction.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColAction.Text = "删除";
            this.ColAction.UseColumnTextForButtonValue = true;
            this.ColAction.Width = 70;
            // 
            // lblBoxBarcodeTitle
            // 
            this.lblBoxBarcodeTitle.AutoSize = true;
            this.lblBoxBarcodeTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 12F, System.Drawing.FontStyle.Bold);
            this.lblBoxBarcodeTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblBoxBarcodeTitle.Location = new System.Drawing.Point(20, 111);
            this.lblBoxBarcodeTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblBoxBarcodeTitle.Name = "lblBoxBarcodeTitle";
            this.lblBoxBarcodeTitle.Size = new System.Drawing.Size(92, 27);
            this.lblBoxBarcodeTitle.TabIndex = 9;
            this.lblBoxBarcodeTitle.Text = "盒子条码";
            // 
            // txtBoxBarcode
            // 
            this.txtBoxBarcode.BackColor = System.Drawing.Color.White;
            this.txtBoxBarcode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtBoxBarcode.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtBoxBarcode.Location = new System.Drawing.Point(123, 107);
            this.txtBoxBarcode.Margin = new System.Windows.Forms.Padding(4);
            this.txtBoxBarcode.Name = "txtBoxBarcode";
            this.txtBoxBarcode.Size = new System.Drawing.Size(405, 35);
            this.txtBoxBarcode.TabIndex = 8;
            this.txtBoxBarcode.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtBoxBarcode_KeyDown);
            // 
            // txtShelfNo
            // 
            this.txtShelfNo.BackColor = System.Drawing.Color.White;
            this.txtShelfNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtShelfNo.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtShelfNo.Location = new System.Drawing.Point(121, 65);
            this.txtShelfNo.Margin = new System.Windows.Forms.Padding(4);
            this.txtShelfNo.Name = "txtShelfNo";
            this.txtShelfNo.Size = new System.Drawing.Size(406, 35);
            this.txtShelfNo.TabIndex = 1;
            this.txtShelfNo.Text = "SHELF-1001";
            this.txtShelfNo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtShelfNo_KeyDown);
            // 
            // lblShelfTitle
            // 
            this.lblShelfTitle.AutoSize = true;
            this.lblShelfTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 12F, System.Drawing.FontStyle.Bold);
            this.lblShelfTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblShelfTitle.Location = new System.Drawing.Point(23, 71);
            this.lblShelfTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblShelfTitle.Name = "lblShelfTitle";
            this.lblShelfTitle.Size = new System.Drawing.Size(72, 27);
            this.lblShelfTitle.TabIndex = 7;
            this.lblShelfTitle.Text = "料架号";
            // 
            // tabPage2
            // 
            this.tabPage2.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPage2.Controls.Add(this.dgvBindList);
            this.tabPage2.Controls.Add(this.btnRefreshBind);
            this.tabPage2.Controls.Add(this.lblBindTitle);
            this.tabPage2.Location = new System.Drawing.Point(4, 36);
            this.tabPage2.Margin = new System.Windows.Forms.Padding(4);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Size = new System.Drawing.Size(537, 686);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "绑定列表";
            // 
            // dgvBindList
            // 
            this.dgvBindList.AllowUserToAddRows = false;
            this.dgvBindList.AllowUserToDeleteRows = false;
            this.dgvBindList.BackgroundColor = System.Drawing.Color.White;
            this.dgvBindList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle3.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvBindList.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvBindList.ColumnHeadersHeight = 29;
            this.dgvBindList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColBindCheck,
            this.ColShelfNo,
            this.ColProductLine,
            this.ColBoxCount,
            this.ColBindTime});
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(232, 245, 233);
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvBindList.DefaultCellStyle = dataGridViewCellStyle4;
            this.dgvBindList.GridColor = System.Drawing.Color.FromArgb(220, 223, 228);
            this.dgvBindList.Location = new System.Drawing.Point(20, 63);
            this.dgvBindList.Margin = new System.Windows.Forms.Padding(4);
            this.dgvBindList.Name = "dgvBindList";
            this.dgvBindList.ReadOnly = true;
            this.dgvBindList.RowHeadersVisible = false;
            this.dgvBindList.RowHeadersWidth = 51;
            this.dgvBindList.RowTemplate.Height = 32;
            this.dgvBindList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvBindList.Size = new System.Drawing.Size(507, 873);
            this.dgvBindList.TabIndex = 1;
            this.dgvBindList.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvBindList_CellContentClick);
            // 
            // ColBindCheck
            // 
            this.ColBindCheck.HeaderText = "✓";
            this.ColBindCheck.MinimumWidth = 6;
            this.ColBindCheck.Name = "ColBindCheck";
            this.ColBindCheck.ReadOnly = true;
            this.ColBindCheck.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColBindCheck.Width = 30;
            // 
            // ColShelfNo
            // 
            this.ColShelfNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ColShelfNo.HeaderText = "料架号";
            this.ColShelfNo.MinimumWidth = 6;
            this.ColShelfNo.Name = "ColShelfNo";
            this.ColShelfNo.ReadOnly = true;
            // 
            // ColProductLine
            // 
            this.ColProductLine.HeaderText = "产线号";
            this.ColProductLine.MinimumWidth = 6;
            this.ColProductLine.Name = "ColProductLine";
            this.ColProductLine.ReadOnly = true;
            this.ColProductLine.Width = 125;
            // 
            // ColBoxCount
            // 
            this.ColBoxCount.HeaderText = "盒数";
            this.ColBoxCount.MinimumWidth = 6;
            this.ColBoxCount.Name = "ColBoxCount";
            this.ColBoxCount.ReadOnly = true;
            this.ColBoxCount.Width = 60;
            // 
            // ColBindTime
            // 
            this.ColBindTime.HeaderText = "绑定时间";
            this.ColBindTime.MinimumWidth = 6;
            this.ColBindTime.Name = "ColBindTime";
            this.ColBindTime.ReadOnly = true;
            this.ColBindTime.Width = 80;
            // 
            // btnRefreshBind
            // 
            this.btnRefreshBind.BackColor = System.Drawing.Color.FromArgb(52, 152, 219);
            this.btnRefreshBind.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefreshBind.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.btnRefreshBind.ForeColor = System.Drawing.Color.White;
            this.btnRefreshBind.Location = new System.Drawing.Point(447, 13);
            this.btnRefreshBind.Margin = new System.Windows.Forms.Padding(4);
            this.btnRefreshBind.Name = "btnRefreshBind";
            this.btnRefreshBind.Size = new System.Drawing.Size(80, 40);
            this.btnRefreshBind.TabIndex = 2;
            this.btnRefreshBind.Text = "刷新";
            this.btnRefreshBind.UseVisualStyleBackColor = false;
            this.btnRefreshBind.Click += new System.EventHandler(this.btnRefreshBind_Click);
            // 
            // lblBindTitle
            // 
            this.lblBindTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 20F, System.Drawing.FontStyle.Bold);
            this.lblBindTitle.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            this.lblBindTitle.Location = new System.Drawing.Point(20, 13);
            this.lblBindTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblBindTitle.Name = "lblBindTitle";
            this.lblBindTitle.Size = new System.Drawing.Size(373, 50);
            this.lblBindTitle.TabIndex = 0;
            this.lblBindTitle.Text = "绑定列表";
            // 
            // tabPageReturn
            // 
            this.tabPageReturn.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPageReturn.Controls.Add(this.lblReturnStatus);
            this.tabPageReturn.Controls.Add(this.cboReturnProductLine);
            this.tabPageReturn.Controls.Add(this.lblReturnProductLineTitle);
            this.tabPageReturn.Controls.Add(this.cboReturnReason);
            this.tabPageReturn.Controls.Add(this.lblReturnReasonTitle);
            this.tabPageReturn.Controls.Add(this.btnCallAGVReturn);
            this.tabPageReturn.Controls.Add(this.btnCompleteReturn);
            this.tabPageReturn.Controls.Add(this.dgvReturnBoxList);
            this.tabPageReturn.Controls.Add(this.lblReturnBoxBarcodeTitle);
            this.tabPageReturn.Controls.Add(this.txtReturnBoxBarcode);
            this.tabPageReturn.Controls.Add(this.txtReturnQty);
            this.tabPageReturn.Controls.Add(this.lblReturnQtyTitle);
            this.tabPageReturn.Controls.Add(this.txtReturnShelfNo);
            this.tabPageReturn.Controls.Add(this.lblReturnShelfTitle);
            this.tabPageReturn.Location = new System.Drawing.Point(4, 36);
            this.tabPageReturn.Margin = new System.Windows.Forms.Padding(4);
            this.tabPageReturn.Name = "tabPageReturn";
            this.tabPageReturn.Size = new System.Drawing.Size(537, 686);
            this.tabPageReturn.TabIndex = 5;
            this.tabPageReturn.Text = "退回绑定";
            this.tabPageReturn.Resize += new System.EventHandler(this.tabPageReturn_Resize);
            // 
            // lblReturnStatus
            // 
            this.lblReturnStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblReturnStatus.BackColor = System.Drawing.Color.White;
            this.lblReturnStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblReturnStatus.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F);
            this.lblReturnStatus.ForeColor = System.Drawing.Color.FromArgb(39, 174, 96);
            this.lblReturnStatus.Location = new System.Drawing.Point(20, 555);
            this.lblReturnStatus.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnStatus.Name = "lblReturnStatus";
            this.lblReturnStatus.Size = new System.Drawing.Size(492, 29);
            this.lblReturnStatus.TabIndex = 13;
            this.lblReturnStatus.Text = "  扫码枪: 已连接  |  已扫描: 0 盒  ";
            // 
            // cboReturnProductLine
            // 
            this.cboReturnProductLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboReturnProductLine.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F);
            this.cboReturnProductLine.FormattingEnabled = true;
            this.cboReturnProductLine.Location = new System.Drawing.Point(121, 25);
            this.cboReturnProductLine.Margin = new System.Windows.Forms.Padding(4);
            this.cboReturnProductLine.Name = "cboReturnProductLine";
            this.cboReturnProductLine.Size = new System.Drawing.Size(407, 32);
            this.cboReturnProductLine.TabIndex = 0;
            this.cboReturnProductLine.SelectedIndexChanged += new System.EventHandler(this.cboProductLine_SelectedIndexChanged);
            // 
            // lblReturnProductLineTitle
            // 
            this.lblReturnProductLineTitle.AutoSize = true;
            this.lblReturnProductLineTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.lblReturnProductLineTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblReturnProductLineTitle.Location = new System.Drawing.Point(24, 30);
            this.lblReturnProductLineTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnProductLineTitle.Name = "lblReturnProductLineTitle";
            this.lblReturnProductLineTitle.Size = new System.Drawing.Size(61, 24);
            this.lblReturnProductLineTitle.TabIndex = 1;
            this.lblReturnProductLineTitle.Text = "产线号";
            // 
            // cboReturnReason
            // 
            this.cboReturnReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboReturnReason.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F);
            this.cboReturnReason.FormattingEnabled = true;
            this.cboReturnReason.Items.AddRange(new object[] {
            "余料退回",
            "不良品退回",
            "尾料退回",
            "其他"});
            this.cboReturnReason.Location = new System.Drawing.Point(121, 65);
            this.cboReturnReason.Margin = new System.Windows.Forms.Padding(4);
            this.cboReturnReason.Name = "cboReturnReason";
            this.cboReturnReason.Size = new System.Drawing.Size(407, 32);
            this.cboReturnReason.TabIndex = 2;
            // 
            // lblReturnReasonTitle
            // 
            this.lblReturnReasonTitle.AutoSize = true;
            this.lblReturnReasonTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.lblReturnReasonTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblReturnReasonTitle.Location = new System.Drawing.Point(24, 70);
            this.lblReturnReasonTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnReasonTitle.Name = "lblReturnReasonTitle";
            this.lblReturnReasonTitle.Size = new System.Drawing.Size(78, 24);
            this.lblReturnReasonTitle.TabIndex = 3;
            this.lblReturnReasonTitle.Text = "退回原因";
            // 
            // btnCallAGVReturn
            // 
            this.btnCallAGVReturn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCallAGVReturn.BackColor = System.Drawing.Color.FromArgb(230, 126, 34);
            this.btnCallAGVReturn.Enabled = false;
            this.btnCallAGVReturn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCallAGVReturn.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F, System.Drawing.FontStyle.Bold);
            this.btnCallAGVReturn.ForeColor = System.Drawing.Color.White;
            this.btnCallAGVReturn.Location = new System.Drawing.Point(287, 595);
            this.btnCallAGVReturn.Margin = new System.Windows.Forms.Padding(4);
            this.btnCallAGVReturn.Name = "btnCallAGVReturn";
            this.btnCallAGVReturn.Size = new System.Drawing.Size(240, 40);
            this.btnCallAGVReturn.TabIndex = 12;
            this.btnCallAGVReturn.Text = "  呼叫AGV  ";
            this.btnCallAGVReturn.UseVisualStyleBackColor = false;
            this.btnCallAGVReturn.Click += new System.EventHandler(this.btnCallAGVReturn_Click);
            // 
            // btnCompleteReturn
            // 
            this.btnCompleteReturn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCompleteReturn.BackColor = System.Drawing.Color.FromArgb(39, 174, 96);
            this.btnCompleteReturn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCompleteReturn.Font = new System.Drawing.Font("Microsoft YaHei UI", 11F, System.Drawing.FontStyle.Bold);
            this.btnCompleteReturn.ForeColor = System.Drawing.Color.White;
            this.btnCompleteReturn.Location = new System.Drawing.Point(20, 595);
            this.btnCompleteReturn.Margin = new System.Windows.Forms.Padding(4);
            this.btnCompleteReturn.Name = "btnCompleteReturn";
            this.btnCompleteReturn.Size = new System.Drawing.Size(240, 40);
            this.btnCompleteReturn.TabIndex = 11;
            this.btnCompleteReturn.Text = "  完成退回  ";
            this.btnCompleteReturn.UseVisualStyleBackColor = false;
            this.btnCompleteReturn.Click += new System.EventHandler(this.btnCompleteReturn_Click);
            // 
            // dgvReturnBoxList
            // 
            this.dgvReturnBoxList.AllowUserToAddRows = false;
            this.dgvReturnBoxList.AllowUserToDeleteRows = false;
            this.dgvReturnBoxList.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvReturnBoxList.BackgroundColor = System.Drawing.Color.White;
            this.dgvReturnBoxList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle5.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvReturnBoxList.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle5;
            this.dgvReturnBoxList.ColumnHeadersHeight = 29;
            this.dgvReturnBoxList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColReturnBoxBarcode,
            this.ColReturnBoxQty,
            this.ColReturnBoxTime,
            this.ColReturnBoxAction});
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(232, 245, 233);
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvReturnBoxList.DefaultCellStyle = dataGridViewCellStyle6;
            this.dgvReturnBoxList.GridColor = System.Drawing.Color.FromArgb(220, 223, 228);
            this.dgvReturnBoxList.Location = new System.Drawing.Point(20, 240);
            this.dgvReturnBoxList.Margin = new System.Windows.Forms.Padding(4);
            this.dgvReturnBoxList.Name = "dgvReturnBoxList";
            this.dgvReturnBoxList.ReadOnly = true;
            this.dgvReturnBoxList.RowHeadersVisible = false;
            this.dgvReturnBoxList.RowHeadersWidth = 51;
            this.dgvReturnBoxList.RowTemplate.Height = 32;
            this.dgvReturnBoxList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvReturnBoxList.Size = new System.Drawing.Size(492, 300);
            this.dgvReturnBoxList.TabIndex = 10;
            this.dgvReturnBoxList.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvReturnBoxList_CellContentClick);
            // 
            // ColReturnBoxBarcode
            // 
            this.ColReturnBoxBarcode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ColReturnBoxBarcode.HeaderText = "盒子条码";
            this.ColReturnBoxBarcode.MinimumWidth = 6;
            this.ColReturnBoxBarcode.Name = "ColReturnBoxBarcode";
            this.ColReturnBoxBarcode.ReadOnly = true;
            // 
            // ColReturnBoxQty
            // 
            this.ColReturnBoxQty.HeaderText = "退回数量";
            this.ColReturnBoxQty.MinimumWidth = 6;
            this.ColReturnBoxQty.Name = "ColReturnBoxQty";
            this.ColReturnBoxQty.ReadOnly = true;
            this.ColReturnBoxQty.Width = 90;
            // 
            // ColReturnBoxTime
            // 
            this.ColReturnBoxTime.HeaderText = "扫描时间";
            this.ColReturnBoxTime.MinimumWidth = 6;
            this.ColReturnBoxTime.Name = "ColReturnBoxTime";
            this.ColReturnBoxTime.ReadOnly = true;
            this.ColReturnBoxTime.Width = 125;
            // 
            // ColReturnBoxAction
            // 
            this.ColReturnBoxAction.HeaderText = "操作";
            this.ColReturnBoxAction.MinimumWidth = 6;
            this.ColReturnBoxAction.Name = "ColReturnBoxAction";
            this.ColReturnBoxAction.ReadOnly = true;
            this.ColReturnBoxAction.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColReturnBoxAction.Text = "删除";
            this.ColReturnBoxAction.UseColumnTextForButtonValue = true;
            this.ColReturnBoxAction.Width = 70;
            // 
            // lblReturnBoxBarcodeTitle
            // 
            this.lblReturnBoxBarcodeTitle.AutoSize = true;
            this.lblReturnBoxBarcodeTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 12F, System.Drawing.FontStyle.Bold);
            this.lblReturnBoxBarcodeTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblReturnBoxBarcodeTitle.Location = new System.Drawing.Point(20, 196);
            this.lblReturnBoxBarcodeTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnBoxBarcodeTitle.Name = "lblReturnBoxBarcodeTitle";
            this.lblReturnBoxBarcodeTitle.Size = new System.Drawing.Size(92, 27);
            this.lblReturnBoxBarcodeTitle.TabIndex = 9;
            this.lblReturnBoxBarcodeTitle.Text = "盒子条码";
            // 
            // txtReturnBoxBarcode
            // 
            this.txtReturnBoxBarcode.BackColor = System.Drawing.Color.White;
            this.txtReturnBoxBarcode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtReturnBoxBarcode.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtReturnBoxBarcode.Location = new System.Drawing.Point(123, 192);
            this.txtReturnBoxBarcode.Margin = new System.Windows.Forms.Padding(4);
            this.txtReturnBoxBarcode.Name = "txtReturnBoxBarcode";
            this.txtReturnBoxBarcode.Size = new System.Drawing.Size(405, 35);
            this.txtReturnBoxBarcode.TabIndex = 8;
            this.txtReturnBoxBarcode.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtReturnBoxBarcode_KeyDown);
            // 
            // txtReturnQty
            // 
            this.txtReturnQty.BackColor = System.Drawing.Color.White;
            this.txtReturnQty.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtReturnQty.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtReturnQty.Location = new System.Drawing.Point(121, 148);
            this.txtReturnQty.Margin = new System.Windows.Forms.Padding(4);
            this.txtReturnQty.Name = "txtReturnQty";
            this.txtReturnQty.Size = new System.Drawing.Size(406, 35);
            this.txtReturnQty.TabIndex = 6;
            this.txtReturnQty.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtReturnQty_KeyDown);
            // 
            // lblReturnQtyTitle
            // 
            this.lblReturnQtyTitle.AutoSize = true;
            this.lblReturnQtyTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.lblReturnQtyTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblReturnQtyTitle.Location = new System.Drawing.Point(24, 154);
            this.lblReturnQtyTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnQtyTitle.Name = "lblReturnQtyTitle";
            this.lblReturnQtyTitle.Size = new System.Drawing.Size(78, 24);
            this.lblReturnQtyTitle.TabIndex = 7;
            this.lblReturnQtyTitle.Text = "退回数量";
            // 
            // txtReturnShelfNo
            // 
            this.txtReturnShelfNo.BackColor = System.Drawing.Color.White;
            this.txtReturnShelfNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtReturnShelfNo.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtReturnShelfNo.Location = new System.Drawing.Point(121, 106);
            this.txtReturnShelfNo.Margin = new System.Windows.Forms.Padding(4);
            this.txtReturnShelfNo.Name = "txtReturnShelfNo";
            this.txtReturnShelfNo.Size = new System.Drawing.Size(406, 35);
            this.txtReturnShelfNo.TabIndex = 4;
            this.txtReturnShelfNo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtReturnShelfNo_KeyDown);
            // 
            // lblReturnShelfTitle
            // 
            this.lblReturnShelfTitle.AutoSize = true;
            this.lblReturnShelfTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 12F, System.Drawing.FontStyle.Bold);
            this.lblReturnShelfTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblReturnShelfTitle.Location = new System.Drawing.Point(23, 112);
            this.lblReturnShelfTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblReturnShelfTitle.Name = "lblReturnShelfTitle";
            this.lblReturnShelfTitle.Size = new System.Drawing.Size(72, 27);
            this.lblReturnShelfTitle.TabIndex = 5;
            this.lblReturnShelfTitle.Text = "料架号";
            // 
            // tabPage5
            // 
            this.tabPage5.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPage5.Controls.Add(this.dgvBindList2);
            this.tabPage5.Controls.Add(this.btnRefreshBind2);
            this.tabPage5.Controls.Add(this.lblBind2Title);
            this.tabPage5.Location = new System.Drawing.Point(4, 36);
            this.tabPage5.Margin = new System.Windows.Forms.Padding(4);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.Size = new System.Drawing.Size(537, 686);
            this.tabPage5.TabIndex = 4;
            this.tabPage5.Text = "退回列表";
            // 
            // dgvBindList2
            // 
            this.dgvBindList2.AllowUserToAddRows = false;
            this.dgvBindList2.AllowUserToDeleteRows = false;
            this.dgvBindList2.BackgroundColor = System.Drawing.Color.White;
            this.dgvBindList2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
            dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle7.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle7.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvBindList2.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle7;
            this.dgvBindList2.ColumnHeadersHeight = 29;
            this.dgvBindList2.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColBind2Check,
            this.ColBind2Shelf,
            this.ColBind2Line,
            this.ColBind2Count,
            this.ColBind2Time});
            dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle8.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.FromArgb(232, 245, 233);
            dataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvBindList2.DefaultCellStyle = dataGridViewCellStyle8;
            this.dgvBindList2.GridColor = System.Drawing.Color.FromArgb(220, 223, 228);
            this.dgvBindList2.Location = new System.Drawing.Point(20, 63);
            this.dgvBindList2.Margin = new System.Windows.Forms.Padding(4);
            this.dgvBindList2.Name = "dgvBindList2";
            this.dgvBindList2.ReadOnly = true;
            this.dgvBindList2.RowHeadersVisible = false;
            this.dgvBindList2.RowHeadersWidth = 51;
            this.dgvBindList2.RowTemplate.Height = 32;
            this.dgvBindList2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvBindList2.Size = new System.Drawing.Size(507, 873);
            this.dgvBindList2.TabIndex = 1;
            this.dgvBindList2.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvBindList2_CellContentClick);
            // 
            // ColBind2Check
            // 
            this.ColBind2Check.HeaderText = "✓";
            this.ColBind2Check.MinimumWidth = 6;
            this.ColBind2Check.Name = "ColBind2Check";
            this.ColBind2Check.ReadOnly = true;
            this.ColBind2Check.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColBind2Check.Width = 30;
            // 
            // ColBind2Shelf
            // 
            this.ColBind2Shelf.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ColBind2Shelf.HeaderText = "料架号";
            this.ColBind2Shelf.MinimumWidth = 6;
            this.ColBind2Shelf.Name = "ColBind2Shelf";
            this.ColBind2Shelf.ReadOnly = true;
            // 
            // ColBind2Line
            // 
            this.ColBind2Line.HeaderText = "产线号";
            this.ColBind2Line.MinimumWidth = 6;
            this.ColBind2Line.Name = "ColBind2Line";
            this.ColBind2Line.ReadOnly = true;
            this.ColBind2Line.Width = 125;
            // 
            // ColBind2Count
            // 
            this.ColBind2Count.HeaderText = "盒数";
            this.ColBind2Count.MinimumWidth = 6;
            this.ColBind2Count.Name = "ColBind2Count";
            this.ColBind2Count.ReadOnly = true;
            this.ColBind2Count.Width = 60;
            // 
            // ColBind2Time
            // 
            this.ColBind2Time.HeaderText = "绑定时间";
            this.ColBind2Time.MinimumWidth = 6;
            this.ColBind2Time.Name = "ColBind2Time";
            this.ColBind2Time.ReadOnly = true;
            this.ColBind2Time.Width = 80;
            // 
            // btnRefreshBind2
            // 
            this.btnRefreshBind2.BackColor = System.Drawing.Color.FromArgb(52, 152, 219);
            this.btnRefreshBind2.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefreshBind2.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.btnRefreshBind2.ForeColor = System.Drawing.Color.White;
            this.btnRefreshBind2.Location = new System.Drawing.Point(447, 13);
            this.btnRefreshBind2.Margin = new System.Windows.Forms.Padding(4);
            this.btnRefreshBind2.Name = "btnRefreshBind2";
            this.btnRefreshBind2.Size = new System.Drawing.Size(80, 40);
            this.btnRefreshBind2.TabIndex = 2;
            this.btnRefreshBind2.Text = "刷新";
            this.btnRefreshBind2.UseVisualStyleBackColor = false;
            this.btnRefreshBind2.Click += new System.EventHandler(this.btnRefreshBind2_Click);
            // 
            // lblBind2Title
            // 
            this.lblBind2Title.Font = new System.Drawing.Font("Microsoft YaHei UI", 20F, System.Drawing.FontStyle.Bold);
            this.lblBind2Title.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            this.lblBind2Title.Location = new System.Drawing.Point(20, 13);
            this.lblBind2Title.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblBind2Title.Name = "lblBind2Title";
            this.lblBind2Title.Size = new System.Drawing.Size(373, 50);
            this.lblBind2Title.TabIndex = 0;
            this.lblBind2Title.Text = "退回列表";
            // 
            // tabPage4
            // 
            this.tabPage4.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPage4.Controls.Add(this.chkCallMaterial);
            this.tabPage4.Controls.Add(this.lblConfigProductLine);
            this.tabPage4.Controls.Add(this.btnScan);
            this.tabPage4.Controls.Add(this.txtScanBarcode);
            this.tabPage4.Controls.Add(this.lblBarcodeTitle);
            this.tabPage4.Controls.Add(this.lblTaskNo);
            this.tabPage4.Controls.Add(this.txtTaskNo);
            this.tabPage4.Controls.Add(this.lblTaskTitle);
            this.tabPage4.Location = new System.Drawing.Point(4, 36);
            this.tabPage4.Margin = new System.Windows.Forms.Padding(4);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Size = new System.Drawing.Size(537, 686);
            this.tabPage4.TabIndex = 3;
            this.tabPage4.Text = "回冲";
            // 
            // chkCallMaterial
            // 
            this.chkCallMaterial.AutoSize = true;
            this.chkCallMaterial.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.chkCallMaterial.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            this.chkCallMaterial.Location = new System.Drawing.Point(20, 146);
            this.chkCallMaterial.Margin = new System.Windows.Forms.Padding(4);
            this.chkCallMaterial.Name = "chkCallMaterial";
            this.chkCallMaterial.Size = new System.Drawing.Size(100, 28);
            this.chkCallMaterial.TabIndex = 8;
            this.chkCallMaterial.Text = "是否叫料";
            this.chkCallMaterial.UseVisualStyleBackColor = true;
            // 
            // lblConfigProductLine
            // 
            this.lblConfigProductLine.AutoSize = true;
            this.lblConfigProductLine.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.lblConfigProductLine.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblConfigProductLine.Location = new System.Drawing.Point(20, 39);
            this.lblConfigProductLine.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblConfigProductLine.Name = "lblConfigProductLine";
            this.lblConfigProductLine.Size = new System.Drawing.Size(71, 24);
            this.lblConfigProductLine.TabIndex = 7;
            this.lblConfigProductLine.Text = "产线号: ";
            // 
            // btnScan
            // 
            this.btnScan.BackColor = System.Drawing.Color.FromArgb(39, 174, 96);
            this.btnScan.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnScan.Font = new System.Drawing.Font("Microsoft YaHei UI", 10F, System.Drawing.FontStyle.Bold);
            this.btnScan.ForeColor = System.Drawing.Color.White;
            this.btnScan.Location = new System.Drawing.Point(447, 211);
            this.btnScan.Margin = new System.Windows.Forms.Padding(4);
            this.btnScan.Name = "btnScan";
            this.btnScan.Size = new System.Drawing.Size(80, 37);
            this.btnScan.TabIndex = 2;
            this.btnScan.Text = "扫码";
            this.btnScan.UseVisualStyleBackColor = false;
            this.btnScan.Click += new System.EventHandler(this.btnScan_Click);
            // 
            // txtScanBarcode
            // 
            this.txtScanBarcode.BackColor = System.Drawing.Color.White;
            this.txtScanBarcode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtScanBarcode.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtScanBarcode.Location = new System.Drawing.Point(20, 211);
            this.txtScanBarcode.Margin = new System.Windows.Forms.Padding(4);
            this.txtScanBarcode.Name = "txtScanBarcode";
            this.txtScanBarcode.Size = new System.Drawing.Size(413, 35);
            this.txtScanBarcode.TabIndex = 1;
            this.txtScanBarcode.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtScanBarcode_KeyDown);
            // 
            // lblBarcodeTitle
            // 
            this.lblBarcodeTitle.AutoSize = true;
            this.lblBarcodeTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.lblBarcodeTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblBarcodeTitle.Location = new System.Drawing.Point(20, 184);
            this.lblBarcodeTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblBarcodeTitle.Name = "lblBarcodeTitle";
            this.lblBarcodeTitle.Size = new System.Drawing.Size(69, 19);
            this.lblBarcodeTitle.TabIndex = 5;
            this.lblBarcodeTitle.Text = "物料条码";
            // 
            // lblTaskNo
            // 
            this.lblTaskNo.BackColor = System.Drawing.Color.FromArgb(52, 152, 219);
            this.lblTaskNo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lblTaskNo.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.lblTaskNo.ForeColor = System.Drawing.Color.White;
            this.lblTaskNo.Location = new System.Drawing.Point(447, 105);
            this.lblTaskNo.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblTaskNo.Name = "lblTaskNo";
            this.lblTaskNo.Size = new System.Drawing.Size(80, 37);
            this.lblTaskNo.TabIndex = 3;
            this.lblTaskNo.Text = "生成";
            this.lblTaskNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblTaskNo.Click += new System.EventHandler(this.lblTaskNo_Click);
            // 
            // txtTaskNo
            // 
            this.txtTaskNo.BackColor = System.Drawing.Color.White;
            this.txtTaskNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtTaskNo.Font = new System.Drawing.Font("Microsoft YaHei UI", 13F);
            this.txtTaskNo.Location = new System.Drawing.Point(20, 105);
            this.txtTaskNo.Margin = new System.Windows.Forms.Padding(4);
            this.txtTaskNo.Name = "txtTaskNo";
            this.txtTaskNo.Size = new System.Drawing.Size(413, 35);
            this.txtTaskNo.TabIndex = 0;
            this.txtTaskNo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtTaskNo_KeyDown);
            // 
            // lblTaskTitle
            // 
            this.lblTaskTitle.AutoSize = true;
            this.lblTaskTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.lblTaskTitle.ForeColor = System.Drawing.Color.FromArgb(108, 117, 125);
            this.lblTaskTitle.Location = new System.Drawing.Point(20, 77);
            this.lblTaskTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblTaskTitle.Name = "lblTaskTitle";
            this.lblTaskTitle.Size = new System.Drawing.Size(54, 19);
            this.lblTaskTitle.TabIndex = 6;
            this.lblTaskTitle.Text = "任务号";
            // 
            // tabPage3
            // 
            this.tabPage3.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.tabPage3.Controls.Add(this.dgvTaskList);
            this.tabPage3.Controls.Add(this.btnRefreshTask);
            this.tabPage3.Controls.Add(this.lblTaskListTitle);
            this.tabPage3.Location = new System.Drawing.Point(4, 36);
            this.tabPage3.Margin = new System.Windows.Forms.Padding(4);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Size = new System.Drawing.Size(537, 686);
            this.tabPage3.TabIndex = 2;
            this.tabPage3.Text = "回冲列表";
            // 
            // dgvTaskList
            // 
            this.dgvTaskList.AllowUserToAddRows = false;
            this.dgvTaskList.AllowUserToDeleteRows = false;
            this.dgvTaskList.BackgroundColor = System.Drawing.Color.White;
            this.dgvTaskList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal;
            dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle9.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle9.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.FromArgb(52, 73, 94);
            dataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvTaskList.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle9;
            this.dgvTaskList.ColumnHeadersHeight = 29;
            this.dgvTaskList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColCheck,
            this.ColTTaskNo,
            this.ColTProductLine,
            this.ColTMaterial,
            this.ColTQty,
            this.ColDelete});
            dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle10.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            dataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(232, 245, 233);
            dataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvTaskList.DefaultCellStyle = dataGridViewCellStyle10;
            this.dgvTaskList.GridColor = System.Drawing.Color.FromArgb(220, 223, 228);
            this.dgvTaskList.Location = new System.Drawing.Point(13, 63);
            this.dgvTaskList.Margin = new System.Windows.Forms.Padding(4);
            this.dgvTaskList.Name = "dgvTaskList";
            this.dgvTaskList.ReadOnly = true;
            this.dgvTaskList.RowHeadersVisible = false;
            this.dgvTaskList.RowHeadersWidth = 51;
            this.dgvTaskList.RowTemplate.Height = 36;
            this.dgvTaskList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvTaskList.Size = new System.Drawing.Size(528, 893);
            this.dgvTaskList.TabIndex = 2;
            this.dgvTaskList.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTaskList_CellContentClick);
            // 
            // ColCheck
            // 
            this.ColCheck.HeaderText = "✓";
            this.ColCheck.MinimumWidth = 6;
            this.ColCheck.Name = "ColCheck";
            this.ColCheck.ReadOnly = true;
            this.ColCheck.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColCheck.Width = 30;
            // 
            // ColTTaskNo
            // 
            this.ColTTaskNo.HeaderText = "任务号";
            this.ColTTaskNo.MinimumWidth = 6;
            this.ColTTaskNo.Name = "ColTTaskNo";
            this.ColTTaskNo.ReadOnly = true;
            this.ColTTaskNo.Width = 110;
            // 
            // ColTProductLine
            // 
            this.ColTProductLine.HeaderText = "产线";
            this.ColTProductLine.MinimumWidth = 6;
            this.ColTProductLine.Name = "ColTProductLine";
            this.ColTProductLine.ReadOnly = true;
            this.ColTProductLine.Width = 55;
            // 
            // ColTMaterial
            // 
            this.ColTMaterial.HeaderText = "物料";
            this.ColTMaterial.MinimumWidth = 6;
            this.ColTMaterial.Name = "ColTMaterial";
            this.ColTMaterial.ReadOnly = true;
            this.ColTMaterial.Width = 110;
            // 
            // ColTQty
            // 
            this.ColTQty.HeaderText = "数量";
            this.ColTQty.MinimumWidth = 6;
            this.ColTQty.Name = "ColTQty";
            this.ColTQty.ReadOnly = true;
            this.ColTQty.Width = 40;
            // 
            // ColDelete
            // 
            this.ColDelete.HeaderText = "删除";
            this.ColDelete.MinimumWidth = 6;
            this.ColDelete.Name = "ColDelete";
            this.ColDelete.ReadOnly = true;
            this.ColDelete.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ColDelete.Text = "✕";
            this.ColDelete.Width = 30;
            // 
            // btnRefreshTask
            // 
            this.btnRefreshTask.BackColor = System.Drawing.Color.FromArgb(52, 152, 219);
            this.btnRefreshTask.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefreshTask.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F, System.Drawing.FontStyle.Bold);
            this.btnRefreshTask.ForeColor = System.Drawing.Color.White;
            this.btnRefreshTask.Location = new System.Drawing.Point(447, 13);
            this.btnRefreshTask.Margin = new System.Windows.Forms.Padding(4);
            this.btnRefreshTask.Name = "btnRefreshTask";
            this.btnRefreshTask.Size = new System.Drawing.Size(80, 40);
            this.btnRefreshTask.TabIndex = 1;
            this.btnRefreshTask.Text = "刷新";
            this.btnRefreshTask.UseVisualStyleBackColor = false;
            this.btnRefreshTask.Click += new System.EventHandler(this.btnRefreshTask_Click);
            // 
            // lblTaskListTitle
            // 
            this.lblTaskListTitle.Font = new System.Drawing.Font("Microsoft YaHei UI", 20F, System.Drawing.FontStyle.Bold);
            this.lblTaskListTitle.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80);
            this.lblTaskListTitle.Location = new System.Drawing.Point(20, 13);
            this.lblTaskListTitle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblTaskListTitle.Name = "lblTaskListTitle";
            this.lblTaskListTitle.Size = new System.Drawing.Size(373, 50);
            this.lblTaskListTitle.TabIndex = 0;
            this.lblTaskListTitle.Text = "回冲列表";
            // 
            // lblScanStatus
            // 
            this.lblScanStatus.BackColor = System.Drawing.Color.White;
            this.lblScanStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblScanStatus.Font = new System.Drawing.Font("Microsoft YaHei UI", 9F);
            this.lblScanStatus.ForeColor = System.Drawing.Color.FromArgb(102, 102, 102);
            this.lblScanStatus.Location = new System.Drawing.Point(5, 740);
            this.lblScanStatus.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblScanStatus.Name = "lblScanStatus";
            this.lblScanStatus.Size = new System.Drawing.Size(545, 29);
            this.lblScanStatus.TabIndex = 5;
            this.lblScanStatus.Text = "  扫码枪: 初始化中...";
            // 
            // frmBindShelf
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(245, 247, 250);
            this.ClientSize = new System.Drawing.Size(552, 771);
            this.Controls.Add(this.lblScanStatus);
            this.Controls.Add(this.tabControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.Name = "frmBindShelf";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "料架绑定";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmBindShelf_FormClosing);
            this.Load += new System.EventHandler(this.frmBindShelf_Load);
            this.Shown += new System.EventHandler(this.frmBindShelf_Shown);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBoxList)).EndInit();
            this.tabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvBindList)).EndInit();
            this.tabPageReturn.ResumeLayout(false);
            this.tabPageReturn.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvReturnBoxList)).EndInit();
            this.tabPage5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvBindList2)).EndInit();
            this.tabPage4.ResumeLayout(false);
            this.tabPage4.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTaskList)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.TabPage tabPageReturn;
        private System.Windows.Forms.TabPage tabPage3;
        private System.Windows.Forms.TabPage tabPage4;
        private System.Windows.Forms.TabPage tabPage5;
        private System.Windows.Forms.Label lblShelfTitle;
        private System.Windows.Forms.TextBox txtShelfNo;
        private System.Windows.Forms.DataGridView dgvBoxList;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBarcode;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColTime;
        private System.Windows.Forms.DataGridViewButtonColumn ColAction;
        private System.Windows.Forms.Button btnComplete;
        private System.Windows.Forms.Button btnCallAGV;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblBindTitle;
        private System.Windows.Forms.Button btnRefreshBind;
        private System.Windows.Forms.DataGridView dgvBindList;
        private System.Windows.Forms.DataGridViewButtonColumn ColBindCheck;
        private System.Windows.Forms.DataGridView dgvBindList2;
        private System.Windows.Forms.DataGridViewButtonColumn ColBind2Check;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBind2Shelf;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBind2Line;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBind2Count;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBind2Time;
        private System.Windows.Forms.Label lblBind2Title;
        private System.Windows.Forms.Button btnRefreshBind2;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColShelfNo;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColProductLine;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBoxCount;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColBindTime;
        private System.Windows.Forms.Label lblTaskListTitle;
        private System.Windows.Forms.Button btnRefreshTask;
        private System.Windows.Forms.DataGridView dgvTaskList;
        private System.Windows.Forms.Label lblTaskTitle;
        private System.Windows.Forms.TextBox txtTaskNo;
        private System.Windows.Forms.Label lblTaskNo;
        private System.Windows.Forms.Label lblBarcodeTitle;
        private System.Windows.Forms.TextBox txtScanBarcode;
        private System.Windows.Forms.Button btnScan;
        private System.Windows.Forms.TextBox txtBoxBarcode;
        private System.Windows.Forms.Label lblBoxBarcodeTitle;
        private System.Windows.Forms.Label lblScanStatus;
        private System.Windows.Forms.DataGridViewButtonColumn ColCheck;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColTTaskNo;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColTProductLine;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColTMaterial;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColTQty;
        private System.Windows.Forms.DataGridViewButtonColumn ColDelete;
        private System.Windows.Forms.ComboBox cboProductLine;
        private System.Windows.Forms.Label lblProductLineTitle;
        private System.Windows.Forms.Label lblConfigProductLine;
        private System.Windows.Forms.CheckBox chkCallMaterial;
        private System.Windows.Forms.Label lblReturnStatus;
        private System.Windows.Forms.ComboBox cboReturnProductLine;
        private System.Windows.Forms.Label lblReturnProductLineTitle;
        private System.Windows.Forms.ComboBox cboReturnReason;
        private System.Windows.Forms.Label lblReturnReasonTitle;
        private System.Windows.Forms.Button btnCallAGVReturn;
        private System.Windows.Forms.Button btnCompleteReturn;
        private System.Windows.Forms.DataGridView dgvReturnBoxList;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColReturnBoxBarcode;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColReturnBoxQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColReturnBoxTime;
        private System.Windows.Forms.DataGridViewButtonColumn ColReturnBoxAction;
        private System.Windows.Forms.Label lblReturnBoxBarcodeTitle;
        private System.Windows.Forms.TextBox txtReturnBoxBarcode;
        private System.Windows.Forms.TextBox txtReturnQty;
        private System.Windows.Forms.Label lblReturnQtyTitle;
        private System.Windows.Forms.TextBox txtReturnShelfNo;
        private System.Windows.Forms.Label lblReturnShelfTitle;
    }
}
