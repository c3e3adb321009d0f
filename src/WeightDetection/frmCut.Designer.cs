using Sunny.UI;
using System;
using System.Drawing;
using System.Windows.Forms;


namespace WeightDetection
{
    partial class frmCut
    {
        /// <summary>
        ///  Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///  Required method for Designer support - do not modify
        ///  the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmCut));
            uiTabControl1 = new Sunny.UI.UITabControl();
            tabPage1 = new System.Windows.Forms.TabPage();
            gridBill = new fzGrid();
            searchPanel = new Sunny.UI.UIPanel();
            btnStartCut = new Sunny.UI.UISymbolButton();
            btnSearch = new Sunny.UI.UISymbolButton();
            eDate = new Sunny.UI.UIDatePicker();
            lblEndDate = new Sunny.UI.UILabel();
            bDate = new Sunny.UI.UIDatePicker();
            lblStartDate = new Sunny.UI.UILabel();
            query = new Sunny.UI.UITextBox();
            lblJobId = new Sunny.UI.UILabel();
            cmbPageSize = new Sunny.UI.UIComboBox();
            uiReview = new UISwitch();
            uiTabControl1.SuspendLayout();
            tabPage1.SuspendLayout();
            (gridBill as System.ComponentModel.ISupportInitialize).BeginInit();
            searchPanel.SuspendLayout();
            SuspendLayout();
            // 
            // uiTabControl1
            // 
            uiTabControl1.Controls.Add(tabPage1);
            uiTabControl1.Dock = DockStyle.Fill;
            uiTabControl1.DrawMode = TabDrawMode.OwnerDrawFixed;
            uiTabControl1.Font = new Font("宋体", 12F);
            uiTabControl1.ItemSize = new Size(150, 40);
            uiTabControl1.Location = new Point(0, 115);
            uiTabControl1.MainPage = "";
            uiTabControl1.Name = "uiTabControl1";
            uiTabControl1.SelectedIndex = 0;
            uiTabControl1.Size = new Size(1304, 685);
            uiTabControl1.SizeMode = TabSizeMode.Fixed;
            uiTabControl1.TabIndex = 0;
            uiTabControl1.TipsFont = new Font("宋体", 9F);
            // 
            // tabPage1
            // 
            tabPage1.Controls.Add(gridBill);
            tabPage1.Location = new Point(0, 40);
            tabPage1.Name = "tabPage1";
            tabPage1.Size = new Size(1304, 645);
            tabPage1.TabIndex = 0;
            tabPage1.Text = "工单列表";
            tabPage1.UseVisualStyleBackColor = true;
            // 
            // gridBill
            // 

            gridBill.AllowUserToAddRows = true;
            gridBill.AllowUserToDeleteRows = true;
            gridBill.AllowUserToResizeRows = true;
            gridBill.AutoCreateColumns = false;
            gridBill.AutoSaveConfiguration = false;
            gridBill.ConfigFilePath = "grid\\fzGrid.json";
            gridBill.DataSource = null;
            gridBill.Dock = DockStyle.Fill;
            gridBill.Location = new Point(0, 0);
            gridBill.Name = "gridBill";
            gridBill.PageSize = 10;
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = Color.FromArgb(235, 243, 255);
            dataGridViewCellStyle1.Font = new Font("宋体", 12F);
            dataGridViewCellStyle1.ForeColor = Color.FromArgb(48, 48, 48);
            dataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(80, 160, 255);
            dataGridViewCellStyle1.SelectionForeColor = Color.White;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            gridBill.RowHeadersDefaultCellStyle = dataGridViewCellStyle1;
            gridBill.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            gridBill.ShowPagination = true;
            gridBill.Size = new Size(1304, 645);
            gridBill.TabIndex = 0;
            // 
            // searchPanel
            // 
            searchPanel.BackColor = Color.WhiteSmoke;
            searchPanel.Controls.Add(uiReview);
            searchPanel.Controls.Add(btnStartCut);
            searchPanel.Controls.Add(btnSearch);

            searchPanel.Controls.Add(eDate);
            searchPanel.Controls.Add(lblEndDate);
            searchPanel.Controls.Add(bDate);
            searchPanel.Controls.Add(lblStartDate);
            searchPanel.Controls.Add(query);
            searchPanel.Controls.Add(lblJobId);
            searchPanel.Dock = DockStyle.Top;
            searchPanel.FillColor = Color.White;
            searchPanel.FillColor2 = Color.FromArgb(249, 250, 251);
            searchPanel.Font = new Font("宋体", 12F);
            searchPanel.Location = new Point(0, 35);
            searchPanel.Margin = new Padding(4, 5, 4, 5);
            searchPanel.MinimumSize = new Size(1, 1);
            searchPanel.Name = "searchPanel";
            searchPanel.Radius = 20;
            searchPanel.RectColor = Color.Silver;
            searchPanel.Size = new Size(1304, 80);
            searchPanel.TabIndex = 1;
            searchPanel.Text = null;
            searchPanel.TextAlignment = ContentAlignment.MiddleCenter;
            

            // 
            // btnStartCut
            // 
            btnStartCut.Cursor = Cursors.Hand;
            btnStartCut.FillColor = Color.FromArgb(22, 163, 74);
            btnStartCut.FillColor2 = Color.FromArgb(22, 163, 74);
            btnStartCut.FillHoverColor = Color.FromArgb(21, 128, 61);
            btnStartCut.FillPressColor = Color.FromArgb(21, 128, 61);
            btnStartCut.FillSelectedColor = Color.FromArgb(21, 128, 61);
            btnStartCut.Font = new Font("宋体", 12F);
            btnStartCut.Location = new Point(915, 10);
            btnStartCut.Margin = new Padding(5);
            btnStartCut.MinimumSize = new Size(1, 1);
            btnStartCut.Name = "btnStartCut";
            btnStartCut.Radius = 10;
            btnStartCut.RectColor = Color.FromArgb(22, 163, 74);
            btnStartCut.RectHoverColor = Color.FromArgb(21, 128, 61);
            btnStartCut.RectPressColor = Color.FromArgb(21, 128, 61);
            btnStartCut.RectSelectedColor = Color.FromArgb(21, 128, 61);
            btnStartCut.Size = new Size(100, 30);
            btnStartCut.Symbol = 61515;
            btnStartCut.TabIndex = 11;
            btnStartCut.Text = "开始切割";
            btnStartCut.TipsFont = new Font("宋体", 9F);
            btnStartCut.Click += BtnStartCut_Click;
            // 
            // btnSearch
            // 
            btnSearch.Cursor = Cursors.Hand;
            btnSearch.FillColor = Color.FromArgb(79, 70, 229);
            btnSearch.FillColor2 = Color.FromArgb(79, 70, 229);
            btnSearch.FillHoverColor = Color.FromArgb(67, 56, 202);
            btnSearch.FillPressColor = Color.FromArgb(67, 56, 202);
            btnSearch.FillSelectedColor = Color.FromArgb(67, 56, 202);
            btnSearch.Font = new Font("宋体", 12F);
            btnSearch.Location = new Point(825, 10);
            btnSearch.Margin = new Padding(5);
            btnSearch.MinimumSize = new Size(1, 1);
            btnSearch.Name = "btnSearch";
            btnSearch.Radius = 10;
            btnSearch.RectColor = Color.FromArgb(79, 70, 229);
            btnSearch.RectHoverColor = Color.FromArgb(67, 56, 202);
            btnSearch.RectPressColor = Color.FromArgb(67, 56, 202);
            btnSearch.RectSelectedColor = Color.FromArgb(67, 56, 202);
            btnSearch.Size = new Size(80, 30);
            btnSearch.Symbol = 61442;
            btnSearch.TabIndex = 10;
            btnSearch.Text = "查询";
            btnSearch.TipsFont = new Font("宋体", 9F);
            btnSearch.Click += BtnSearch_Click;
            // 
            // eDate
            // 
            eDate.Cursor = Cursors.IBeam;
            eDate.FillColor = Color.White;
            eDate.Font = new Font("宋体", 12F);
            eDate.Location = new Point(690, 12);
            eDate.Margin = new Padding(4, 5, 4, 5);
            eDate.MaxLength = 10;
            eDate.MinimumSize = new Size(1, 16);
            eDate.Name = "eDate";
            eDate.Padding = new Padding(5, 5, 30, 5);
            eDate.Radius = 10;
            eDate.RectColor = Color.Gainsboro;
            eDate.Size = new Size(120, 26);
            eDate.SymbolDropDown = 61555;
            eDate.SymbolNormal = 61555;
            eDate.SymbolSize = 24;
            eDate.TabIndex = 9;
            eDate.Text = "2024-01-01";
            eDate.TextAlignment = ContentAlignment.MiddleLeft;
            eDate.Value = new DateTime(2024, 1, 1, 0, 0, 0, 0);
            eDate.Watermark = "";
            // 
            // lblEndDate
            // 
            lblEndDate.BackColor = Color.White;
            lblEndDate.Font = new Font("宋体", 12F);
            lblEndDate.ForeColor = Color.FromArgb(48, 48, 48);
            lblEndDate.Location = new Point(615, 15);
            lblEndDate.Name = "lblEndDate";
            lblEndDate.Size = new Size(70, 25);
            lblEndDate.TabIndex = 8;
            lblEndDate.Text = "结束时间:";
            lblEndDate.TextAlign = ContentAlignment.MiddleRight;
            // 
            // bDate
            // 
            bDate.Cursor = Cursors.IBeam;
            bDate.FillColor = Color.White;
            bDate.Font = new Font("宋体", 12F);
            bDate.Location = new Point(480, 12);
            bDate.Margin = new Padding(4, 5, 4, 5);
            bDate.MaxLength = 10;
            bDate.MinimumSize = new Size(1, 16);
            bDate.Name = "bDate";
            bDate.Padding = new Padding(5, 5, 30, 5);
            bDate.Radius = 10;
            bDate.RectColor = Color.Gainsboro;
            bDate.Size = new Size(120, 26);
            bDate.SymbolDropDown = 61555;
            bDate.SymbolNormal = 61555;
            bDate.SymbolSize = 24;
            bDate.TabIndex = 7;
            bDate.Text = "2024-01-01";
            bDate.TextAlignment = ContentAlignment.MiddleLeft;
            bDate.Value = new DateTime(2024, 1, 1, 0, 0, 0, 0);
            bDate.Watermark = "";
            // 
            // lblStartDate
            // 
            lblStartDate.BackColor = Color.White;
            lblStartDate.Font = new Font("宋体", 12F);
            lblStartDate.ForeColor = Color.FromArgb(48, 48, 48);
            lblStartDate.Location = new Point(405, 15);
            lblStartDate.Name = "lblStartDate";
            lblStartDate.Size = new Size(70, 25);
            lblStartDate.TabIndex = 6;
            lblStartDate.Text = "开始时间:";
            lblStartDate.TextAlign = ContentAlignment.MiddleRight;
            // 
            // query
            // 
            query.Cursor = Cursors.IBeam;
            query.Font = new Font("宋体", 12F);
            query.Location = new Point(147, 12);
            query.Margin = new Padding(4, 5, 4, 5);
            query.MinimumSize = new Size(1, 16);
            query.Name = "query";
            query.Padding = new Padding(5);
            query.Radius = 10;
            query.RectColor = Color.Gainsboro;
            query.ShowText = false;
            query.Size = new Size(251, 26);
            query.TabIndex = 1;
            query.TextAlignment = ContentAlignment.MiddleLeft;
            query.Watermark = "";
            // 
            // lblJobId
            // 
            lblJobId.BackColor = Color.White;
            lblJobId.Font = new Font("宋体", 12F);
            lblJobId.ForeColor = Color.FromArgb(48, 48, 48);
            lblJobId.Location = new Point(20, 15);
            lblJobId.Name = "lblJobId";
            lblJobId.Size = new Size(120, 25);
            lblJobId.TabIndex = 0;
            lblJobId.Text = "工单号/程序号:";
            lblJobId.TextAlign = ContentAlignment.MiddleRight;
            // 
            // cmbPageSize
            // 
            cmbPageSize.DataSource = null;
            cmbPageSize.DropDownStyle = UIDropDownStyle.DropDownList;
            cmbPageSize.FillColor = Color.White;
            cmbPageSize.Font = new Font("宋体", 12F);
            cmbPageSize.ItemHoverColor = Color.FromArgb(155, 200, 255);
            cmbPageSize.Items.AddRange(new object[] { 5, 10, 20, 50 });
            cmbPageSize.ItemSelectForeColor = Color.FromArgb(235, 243, 255);
            cmbPageSize.Location = new Point(410, 8);
            cmbPageSize.Margin = new Padding(4, 5, 4, 5);
            cmbPageSize.MinimumSize = new Size(1, 16);
            cmbPageSize.Name = "cmbPageSize";
            cmbPageSize.Padding = new Padding(5, 5, 30, 5);
            cmbPageSize.Radius = 10;
            cmbPageSize.RectColor = Color.Gainsboro;
            cmbPageSize.Size = new Size(60, 24);
            cmbPageSize.SymbolSize = 24;
            cmbPageSize.TabIndex = 4;
            cmbPageSize.TextAlignment = ContentAlignment.MiddleLeft;
            cmbPageSize.Watermark = "";
            // 
            // uiReview
            // 
            this.uiReview.ActiveText = "等待切割";
            this.uiReview.Font = new System.Drawing.Font("宋体", 12F);
            this.uiReview.InActiveText = "完成切割";
            this.uiReview.Location = new System.Drawing.Point(23, 43);
            this.uiReview.MinimumSize = new System.Drawing.Size(1, 1);
            this.uiReview.Name = "uiReview";
            this.uiReview.Size = new System.Drawing.Size(120, 29);
            this.uiReview.TabIndex = 12;
            this.uiReview.Text = "等待切割";
            this.uiReview.Active = true;
            // 
            // frmCut
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(1304, 800);
            Controls.Add(uiTabControl1);
            Controls.Add(searchPanel);
            Icon = (Icon)resources.GetObject("$this.Icon");
            Name = "frmCut";
            Text = "切割机器";
            ZoomScaleRect = new Rectangle(15, 15, 1200, 800);
            FormClosing += new FormClosingEventHandler(FrmCut_FormClosing);
            Load += new EventHandler(frmCut_Load);
            Resize += new EventHandler(frmCut_Resize);
            uiTabControl1.ResumeLayout(false);
            tabPage1.ResumeLayout(false);
            (gridBill as System.ComponentModel.ISupportInitialize).EndInit();
            searchPanel.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
        private UITabControl uiTabControl1;
        private TabPage tabPage1;
        private UIPanel searchPanel;
        private UILabel lblJobId;
        private UITextBox query;
        private UILabel lblStartDate;
        private UIDatePicker bDate;
        private UILabel lblEndDate;
        private UIDatePicker eDate;
        private UISymbolButton btnSearch;
        private UISymbolButton btnStartCut;
        private UIComboBox cmbPageSize;
        private fzGrid gridBill;
        private UISwitch uiReview;
    }
}
