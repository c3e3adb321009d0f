using Sunny.UI;
using System.Drawing;
using System.Windows.Forms;

namespace WeightDetection
{
    partial class frmMain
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

        private void InitializeComponent()
        {
            pnTop = new UIPanel();
            uiLabel1 = new UILabel();
            txtJobId = new UITextBox();
            lblBill = new UILabel();
            lblScale = new UILabel();
            flpPartList = new UIFlowLayoutPanel();
            pnWeigh = new UIPanel();
            lblWeight = new UILabel();
            lblCount = new UILabel();
            lblResult = new UILabel();
            flpBlemish = new UIFlowLayoutPanel();
            pnButtons = new UIPanel();
            btnSave = new UISymbolButton();
            btnPrint = new UISymbolButton();
            btnDelete = new UISymbolButton();
            btnFinish = new UISymbolButton();
            dgvPrintedList = new UIDataGridView();
            colId = new DataGridViewTextBoxColumn();
            colCheckCode = new DataGridViewTextBoxColumn();
            colWeight = new DataGridViewTextBoxColumn();
            colCount = new DataGridViewTextBoxColumn();
            colGrade = new DataGridViewTextBoxColumn();
            colCheckDate = new DataGridViewTextBoxColumn();
            pnTop.SuspendLayout();
            pnWeigh.SuspendLayout();
            pnButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvPrintedList).BeginInit();
            SuspendLayout();
            // 
            // pnTop
            // 
            pnTop.Controls.Add(uiLabel1);
            pnTop.Controls.Add(txtJobId);
            pnTop.Controls.Add(lblBill);
            pnTop.Controls.Add(lblScale);
            pnTop.Dock = DockStyle.Top;
            pnTop.Font = new Font("宋体", 12F);
            pnTop.Name = "pnTop";
            pnTop.Size = new Size(1024, 80);
            // 
            // uiLabel1
            // 
            uiLabel1.Location = new Point(10, 12);
            uiLabel1.Name = "uiLabel1";
            uiLabel1.Size = new Size(80, 28);
            uiLabel1.Text = "工单号:";
            // 
            // txtJobId
            // 
            txtJobId.Location = new Point(95, 10);
            txtJobId.Name = "txtJobId";
            txtJobId.Size = new Size(200, 30);
            txtJobId.TabIndex = 0;
            txtJobId.KeyPress += txtJobId_KeyPress;
            // 
            // lblBill
            // 
            lblBill.Location = new Point(310, 12);
            lblBill.Name = "lblBill";
            lblBill.Size = new Size(700, 28);
            lblBill.Text = "";
            // 
            // lblScale
            // 
            lblScale.Location = new Point(10, 48);
            lblScale.Name = "lblScale";
            lblScale.Size = new Size(700, 28);
            lblScale.Text = "电子秤：";
            // 
            // flpPartList
            // 
            flpPartList.AutoScroll = true;
            flpPartList.Dock = DockStyle.Top;
            flpPartList.Name = "flpPartList";
            flpPartList.Size = new Size(1024, 280);
            // 
            // pnWeigh
            // 
            pnWeigh.Controls.Add(lblWeight);
            pnWeigh.Controls.Add(lblCount);
            pnWeigh.Controls.Add(lblResult);
            pnWeigh.Controls.Add(flpBlemish);
            pnWeigh.Dock = DockStyle.Top;
            pnWeigh.Name = "pnWeigh";
            pnWeigh.Size = new Size(1024, 110);
            // 
            // lblWeight
            // 
            lblWeight.Font = new Font("宋体", 28F, FontStyle.Bold);
            lblWeight.Location = new Point(10, 10);
            lblWeight.Name = "lblWeight";
            lblWeight.Size = new Size(280, 50);
            lblWeight.Text = "0.00 kg";
            // 
            // lblCount
            // 
            lblCount.Font = new Font("宋体", 16F);
            lblCount.Location = new Point(10, 68);
            lblCount.Name = "lblCount";
            lblCount.Size = new Size(160, 32);
            lblCount.Text = "";
            // 
            // lblResult
            // 
            lblResult.Font = new Font("宋体", 16F, FontStyle.Bold);
            lblResult.Location = new Point(180, 68);
            lblResult.Name = "lblResult";
            lblResult.Size = new Size(110, 32);
            lblResult.Text = "";
            // 
            // flpBlemish
            // 
            flpBlemish.Location = new Point(300, 5);
            flpBlemish.Name = "flpBlemish";
            flpBlemish.Size = new Size(710, 100);
            // 
            // pnButtons
            // 
            pnButtons.Controls.Add(btnSave);
            pnButtons.Controls.Add(btnPrint);
            pnButtons.Controls.Add(btnDelete);
            pnButtons.Controls.Add(btnFinish);
            pnButtons.Dock = DockStyle.Top;
            pnButtons.Name = "pnButtons";
            pnButtons.Size = new Size(1024, 50);
            // 
            // btnSave
            // 
            btnSave.Location = new Point(10, 6);
            btnSave.Name = "btnSave";
            btnSave.Size = new Size(140, 38);
            btnSave.Text = "保存并打印";
            btnSave.Click += btnSave_Click;
            // 
            // btnPrint
            // 
            btnPrint.Location = new Point(160, 6);
            btnPrint.Name = "btnPrint";
            btnPrint.Size = new Size(110, 38);
            btnPrint.Text = "补打";
            btnPrint.Click += btnPrint_Click;
            // 
            // btnDelete
            // 
            btnDelete.Location = new Point(280, 6);
            btnDelete.Name = "btnDelete";
            btnDelete.Size = new Size(110, 38);
            btnDelete.Text = "删除";
            btnDelete.Click += btnDelete_Click;
            // 
            // btnFinish
            // 
            btnFinish.Location = new Point(400, 6);
            btnFinish.Name = "btnFinish";
            btnFinish.Size = new Size(110, 38);
            btnFinish.Text = "完成";
            btnFinish.Click += btnFinish_Click;
            // 
            // dgvPrintedList
            // 
            dgvPrintedList.AllowUserToAddRows = false;
            dgvPrintedList.AllowUserToDeleteRows = false;
            dgvPrintedList.Columns.AddRange(new DataGridViewColumn[] { colId, colCheckCode, colWeight, colCount, colGrade, colCheckDate });
            dgvPrintedList.Dock = DockStyle.Fill;
            dgvPrintedList.MultiSelect = false;
            dgvPrintedList.Name = "dgvPrintedList";
            dgvPrintedList.ReadOnly = true;
            dgvPrintedList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            colId.HeaderText = "ID";
            colId.Name = "colId";
            colCheckCode.HeaderText = "批号";
            colCheckCode.Name = "colCheckCode";
            colWeight.HeaderText = "重量";
            colWeight.Name = "colWeight";
            colCount.HeaderText = "数量";
            colCount.Name = "colCount";
            colGrade.HeaderText = "等级";
            colGrade.Name = "colGrade";
            colCheckDate.HeaderText = "检验时间";
            colCheckDate.Name = "colCheckDate";
            colCheckDate.Width = 180;
            // 
            // frmMain
            // 
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(1024, 768);
            Controls.Add(dgvPrintedList);
            Controls.Add(pnButtons);
            Controls.Add(pnWeigh);
            Controls.Add(flpPartList);
            Controls.Add(pnTop);
            Font = new Font("宋体", 12F);
            Name = "frmMain";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "裁片称重检验";
            Load += frmMain_Load;
            FormClosing += frmMain_FormClosing;
            pnTop.ResumeLayout(false);
            pnWeigh.ResumeLayout(false);
            pnButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgvPrintedList).EndInit();
            ResumeLayout(false);
        }

        #endregion

        private UIPanel pnTop;
        private UILabel uiLabel1;
        private UITextBox txtJobId;
        private UILabel lblBill;
        private UILabel lblScale;
        private UIFlowLayoutPanel flpPartList;
        private UIPanel pnWeigh;
        private UILabel lblWeight;
        private UILabel lblCount;
        private UILabel lblResult;
        private UIFlowLayoutPanel flpBlemish;
        private UIPanel pnButtons;
        private UISymbolButton btnSave;
        private UISymbolButton btnPrint;
        private UISymbolButton btnDelete;
        private UISymbolButton btnFinish;
        private UIDataGridView dgvPrintedList;
        private DataGridViewTextBoxColumn colId;
        private DataGridViewTextBoxColumn colCheckCode;
        private DataGridViewTextBoxColumn colWeight;
        private DataGridViewTextBoxColumn colCount;
        private DataGridViewTextBoxColumn colGrade;
        private DataGridViewTextBoxColumn colCheckDate;
    }
}
