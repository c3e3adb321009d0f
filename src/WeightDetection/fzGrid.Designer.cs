namespace WeightDetection
{
    partial class fzGrid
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
            paginationPanel = new Sunny.UI.UIPanel();
            cmbPageSize = new Sunny.UI.UIComboBox();
            lblPageInfo = new Sunny.UI.UILabel();
            btnNext = new Sunny.UI.UISymbolButton();
            btnPrev = new Sunny.UI.UISymbolButton();
            uiDataGridView1 = new Sunny.UI.UIDataGridView();
            ID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            NameColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            paginationPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)uiDataGridView1).BeginInit();
            SuspendLayout();
            // 
            // paginationPanel
            // 
            paginationPanel.BackColor = System.Drawing.Color.WhiteSmoke;
            paginationPanel.Controls.Add(cmbPageSize);
            paginationPanel.Controls.Add(lblPageInfo);
            paginationPanel.Controls.Add(btnNext);
            paginationPanel.Controls.Add(btnPrev);
            paginationPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            paginationPanel.FillColor = System.Drawing.Color.White;
            paginationPanel.FillColor2 = System.Drawing.Color.FromArgb(249, 250, 251);
            paginationPanel.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            paginationPanel.Location = new System.Drawing.Point(0, 382);
            paginationPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            paginationPanel.MinimumSize = new System.Drawing.Size(1, 1);
            paginationPanel.Name = "paginationPanel";
            paginationPanel.Radius = 20;
            paginationPanel.RectColor = System.Drawing.Color.Silver;
            paginationPanel.Size = new System.Drawing.Size(651, 50);
            paginationPanel.TabIndex = 3;
            paginationPanel.Text = null;
            paginationPanel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cmbPageSize
            // 
            cmbPageSize.DataSource = new object[] { "5", "10", "20", "50" };
            cmbPageSize.DropDownStyle = Sunny.UI.UIDropDownStyle.DropDownList;
            cmbPageSize.FillColor = System.Drawing.Color.White;
            cmbPageSize.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            cmbPageSize.ItemHoverColor = System.Drawing.Color.FromArgb(155, 200, 255);
            cmbPageSize.ItemSelectBackColor = System.Drawing.Color.FromArgb(155, 200, 255);
            cmbPageSize.ItemSelectForeColor = System.Drawing.Color.FromArgb(80, 160, 255);
            cmbPageSize.Location = new System.Drawing.Point(469, 10);
            cmbPageSize.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            cmbPageSize.MinimumSize = new System.Drawing.Size(1, 1);
            cmbPageSize.Name = "cmbPageSize";
            cmbPageSize.Padding = new System.Windows.Forms.Padding(0, 0, 30, 2);
            cmbPageSize.Radius = 10;
            cmbPageSize.Size = new System.Drawing.Size(73, 35);
            cmbPageSize.SymbolSize = 24;
            cmbPageSize.TabIndex = 4;
            cmbPageSize.Text = "10";
            cmbPageSize.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            cmbPageSize.Watermark = "";
            // 
            // lblPageInfo
            // 
            lblPageInfo.BackColor = System.Drawing.Color.White;
            lblPageInfo.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            lblPageInfo.ForeColor = System.Drawing.Color.FromArgb(48, 48, 48);
            lblPageInfo.Location = new System.Drawing.Point(110, 8);
            lblPageInfo.Name = "lblPageInfo";
            lblPageInfo.Size = new System.Drawing.Size(365, 35);
            lblPageInfo.TabIndex = 2;
            lblPageInfo.Text = "第 1 页，共 1 页";
            lblPageInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnNext
            // 
            btnNext.Cursor = System.Windows.Forms.Cursors.Hand;
            btnNext.FillColor = System.Drawing.Color.FromArgb(79, 70, 229);
            btnNext.FillColor2 = System.Drawing.Color.FromArgb(79, 70, 229);
            btnNext.FillHoverColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.FillPressColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.FillSelectedColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            btnNext.Location = new System.Drawing.Point(551, 10);
            btnNext.Margin = new System.Windows.Forms.Padding(5);
            btnNext.MinimumSize = new System.Drawing.Size(1, 1);
            btnNext.Name = "btnNext";
            btnNext.Radius = 10;
            btnNext.RectColor = System.Drawing.Color.FromArgb(79, 70, 229);
            btnNext.RectHoverColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.RectPressColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.RectSelectedColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnNext.Size = new System.Drawing.Size(80, 35);
            btnNext.Symbol = 61524;
            btnNext.TabIndex = 1;
            btnNext.Text = "下一页";
            btnNext.TipsFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            // 
            // btnPrev
            // 
            btnPrev.Cursor = System.Windows.Forms.Cursors.Hand;
            btnPrev.FillColor = System.Drawing.Color.FromArgb(79, 70, 229);
            btnPrev.FillColor2 = System.Drawing.Color.FromArgb(79, 70, 229);
            btnPrev.FillHoverColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.FillPressColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.FillSelectedColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            btnPrev.Location = new System.Drawing.Point(20, 8);
            btnPrev.Margin = new System.Windows.Forms.Padding(5);
            btnPrev.MinimumSize = new System.Drawing.Size(1, 1);
            btnPrev.Name = "btnPrev";
            btnPrev.Radius = 10;
            btnPrev.RectColor = System.Drawing.Color.FromArgb(79, 70, 229);
            btnPrev.RectHoverColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.RectPressColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.RectSelectedColor = System.Drawing.Color.FromArgb(67, 56, 202);
            btnPrev.Size = new System.Drawing.Size(80, 35);
            btnPrev.Symbol = 61523;
            btnPrev.TabIndex = 0;
            btnPrev.Text = "上一页";
            btnPrev.TipsFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            // 
            // uiDataGridView1
            // 
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(235, 243, 255);
            uiDataGridView1.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            uiDataGridView1.BackgroundColor = System.Drawing.Color.White;
            uiDataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(80, 160, 255);
            dataGridViewCellStyle2.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            uiDataGridView1.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            uiDataGridView1.ColumnHeadersHeight = 32;
            uiDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            uiDataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { ID, NameColumn });
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            uiDataGridView1.DefaultCellStyle = dataGridViewCellStyle3;
            uiDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            uiDataGridView1.EnableHeadersVisualStyles = false;
            uiDataGridView1.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            uiDataGridView1.GridColor = System.Drawing.Color.FromArgb(80, 160, 255);
            uiDataGridView1.Location = new System.Drawing.Point(0, 0);
            uiDataGridView1.Name = "uiDataGridView1";
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(235, 243, 255);
            dataGridViewCellStyle4.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.Color.FromArgb(48, 48, 48);
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(80, 160, 255);
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            uiDataGridView1.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            dataGridViewCellStyle5.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle5.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            uiDataGridView1.RowsDefaultCellStyle = dataGridViewCellStyle5;
            uiDataGridView1.RowTemplate.Height = 23;
            uiDataGridView1.SelectedIndex = -1;
            uiDataGridView1.Size = new System.Drawing.Size(651, 382);
            uiDataGridView1.StripeOddColor = System.Drawing.Color.FromArgb(235, 243, 255);
            uiDataGridView1.TabIndex = 4;
            // 
            // ID
            // 
            ID.HeaderText = "ID";
            ID.Name = "ID";
            // 
            // NameColumn
            // 
            NameColumn.HeaderText = "名称";
            NameColumn.Name = "NameColumn";
            // 
            // fzGrid
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(uiDataGridView1);
            Controls.Add(paginationPanel);
            Name = "fzGrid";
            Size = new System.Drawing.Size(651, 432);
            paginationPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)uiDataGridView1).EndInit();
            ResumeLayout(false);
        }

        private Sunny.UI.UIPanel paginationPanel;
        private Sunny.UI.UIComboBox cmbPageSize;
        private Sunny.UI.UILabel lblPageInfo;
        private Sunny.UI.UISymbolButton btnNext;
        private Sunny.UI.UISymbolButton btnPrev;
        private Sunny.UI.UIDataGridView uiDataGridView1;
        private System.Windows.Forms.DataGridViewTextBoxColumn ID;
        private System.Windows.Forms.DataGridViewTextBoxColumn NameColumn;
    }
}
