/*
 * Shows a maximized list of work orders and lets the operator open a cutting or inspection dialog
 * for a row. The grid's columns, rows and search come from three report endpoints on the
 * configured server. The constructor loads the local settings first, because every URL is built
 * from them, then wires the grid, picks the job button by the configured application name and
 * starts a device status refresh. Both job buttons and a row double-click end in one handler,
 * which branches on the row's id prefix and reloads the grid after the dialog closes. The status
 * button can be recoloured from any thread, and closing the form exits the whole application.
 */
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;
using RJCP.IO.Ports;
using System.Net.Http;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace WeightDetection
{
    // 工单加工完成页面
    public partial class frmReport : Form
    {
        private string _openFrm = "";

        /// <summary>
        /// reportid is inserted into all three query strings exactly as given, without escaping;
        /// the default "2002" selects a report when the caller passes none.
        /// </summary>
        public frmReport(string reportid = "2002")
        {
            InitializeComponent();
            WindowState = FormWindowState.Maximized;
            // 加载本地配置（ini）- 避免硬编码
            PublicClass.getDataEntity();

            // 设置dataGridView1的属性
            fDataGridView1.ColumnApiUrl = PublicClass.dataEntity.MesApiUrl + "/touch/getReportCols?reportId=" + reportid + "&subTitle=true";

            fDataGridView1.DataApiUrl = PublicClass.dataEntity.MesApiUrl + "/touch/getReportData?reportId=" + reportid;

            // LoadDataAsync below is not awaited, so the constructor returns before columns and
            // rows arrive; all three URLs have to be set before that call.
            fDataGridView1.QueryApiUrl = PublicClass.dataEntity.MesApiUrl + "/touch/getReportSearch?reportId=" + reportid;

            // 订阅FDataGridView的事件
            fDataGridView1.RowDoubleClick += OnRowDoubleClick;

            // 加载列和数据
            fDataGridView1.LoadDataAsync();

            // Only one job button is placed, chosen by the APP/应用名称 ini entry; a name matching
            // neither value leaves the panel with no job button. The designer adds no button to
            // toolsPanel, so these Add calls also fix the buttons' left-to-right order.
            string appname = PublicClass.ReadIni("APP", "应用名称", "裁片追溯系统");
            if (appname == "裁片追溯系统")
            {
                toolsPanel.Controls.Add(btnCut);
            }
            else if (appname == "检验追溯系统")
            {
                toolsPanel.Controls.Add(btnCheck);
            }

            this.Text = appname + "工单列表    操作人：" + PublicClass.CurrentUserName;

            // 添加设备维保按钮
            toolsPanel.Controls.Add(btnMaintenance);

            // 添加追溯记录按钮
            toolsPanel.Controls.Add(btnTraceRecord);

            // 添加设备按钮
            toolsPanel.Controls.Add(btnDevStatus);

            // 初始化设备状态管理器
            DeviceStatusManager.Initialize();
            
            // 异步请求服务器当前状态
            Task.Run(() => DeviceStatusManager.RefreshCurrentStatusFromServer());
        }
        
        // 更新设备状态按钮UI（带颜色）
        public void UpdateDevStatusButtonUi(string status)
        {
            // This guard runs before the thread check, so a call arriving after the form closes
            // returns quietly instead of calling BeginInvoke on a disposed form, which would
            // throw.
            if (IsDisposed || btnDevStatus == null || btnDevStatus.IsDisposed)
                return;
            
            if (InvokeRequired)
            {
                // BeginInvoke queues this same method on the UI thread and returns at once, so a
                // background caller never waits for the repaint; on the second pass InvokeRequired
                // is false and the colours are applied.
                BeginInvoke(new Action<string>(UpdateDevStatusButtonUi), status);
                return;
            }
            
            btnDevStatus.Text = status;
            // back paints the normal fill and border, and hover covers the hover,
            // press and selected states, so the button shows the status colours whatever the
            // pointer does.
            var colors = DeviceStatusManager.GetButtonColors(status);
            btnDevStatus.FillColor = colors.back;
            btnDevStatus.FillColor2 = colors.back;
            btnDevStatus.FillSelectedColor = colors.hover;
            btnDevStatus.RectColor = colors.back;
            btnDevStatus.FillHoverColor = colors.hover;
            btnDevStatus.FillPressColor = colors.hover;
            btnDevStatus.RectHoverColor = colors.hover;
            btnDevStatus.RectPressColor = colors.hover;
            btnDevStatus.RectSelectedColor = colors.hover;
            
            // 强制刷新确保颜色立即显示
            btnDevStatus.Refresh();
            toolsPanel?.Refresh();
        }


        // 处理双击行事件
        private void OnRowDoubleClick(object sender, DataGridViewRowDoubleClickEventArgs e)
        {
            // A row lacking billcode, dyeitem2code or id throws KeyNotFoundException, and a null
            // value throws on ToString; both land in the catch below as a message box.
            try
            {
                // 获取双击行的数据
                Dictionary<string, object> rowData = fDataGridView1.GetRowData(e.RowIndex);
                
                // 从字典中获取指定字段的值（可根据实际需求修改字段名）
                string billCode = rowData["billcode"].ToString();
                var cutCode = rowData["dyeitem2code"].ToString();
                var rowId = rowData["id"].ToString();

                // The id prefix alone picks the dialog: an id starting with "cut" opens frmCutWin,
                // one starting with "check" opens frmMain, and any other id does nothing.
                if (rowId.StartsWith("cut"))
                {
                    // 打开切割对话框
                    frmCutWin frm = new frmCutWin(PublicClass.CurrentUserName, PublicClass.CurrentUsercode);
                    frm.SetJobId(billCode, cutCode);
                    // ShowDialog blocks until the operator closes the dialog, so RefreshData
                    // reloads the rows only after the job work is finished.
                    frm.ShowDialog();

                    fDataGridView1.RefreshData();
                }
                else if (rowId.StartsWith("check"))
                {
                    // 打开检验对话框
                    frmMain frm = new frmMain(PublicClass.CurrentUserName, PublicClass.CurrentUsercode);
                    frm.SetJobId(billCode, cutCode);
                    frm.ShowDialog();

                    fDataGridView1.RefreshData();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"处理双击行事件时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 切割按钮点击事件
        private void btnCut_Click(object sender, EventArgs e)
        {
            try
            {
                // 获取选中的行数据
                Dictionary<string, object> selectedRowData = fDataGridView1.GetSelectedRowData();
                // A null result means no row is selected. The button does not open a dialog of its
                // own; it reuses the double-click handler, so the dialog shown still depends on
                // the row's id prefix.
                if (selectedRowData != null)
                {
                    // 构造一个DataGridViewRowDoubleClickEventArgs对象
                    DataGridViewRow row = fDataGridView1.uiDataGridView1.CurrentRow;
                    DataGridViewRowDoubleClickEventArgs e1 = new DataGridViewRowDoubleClickEventArgs(row, row.Index, 0);
                    // 调用OnRowDoubleClick方法
                    OnRowDoubleClick(sender, e1);
                }
                else
                {
                    MessageBox.Show("请先选择一行数据", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"切割按钮点击事件处理时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 检验按钮点击事件
        private void btnCheck_Click(object sender, EventArgs e)
        {
            try
            {
                // 获取选中的行数据
                Dictionary<string, object> selectedRowData = fDataGridView1.GetSelectedRowData();
                // Same path as btnCut_Click, so this button can also open the cutting dialog if
                // the row's id starts with "cut".
                if (selectedRowData != null)
                {
                    // 构造一个DataGridViewRowDoubleClickEventArgs对象
                    DataGridViewRow row = fDataGridView1.uiDataGridView1.CurrentRow;
                    DataGridViewRowDoubleClickEventArgs e1 = new DataGridViewRowDoubleClickEventArgs(row, row.Index, 0);
                    // 调用OnRowDoubleClick方法
                    OnRowDoubleClick(sender, e1);
                }
                else
                {
                    MessageBox.Show("请先选择一行数据", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"检验按钮点击事件处理时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 设备维保按钮点击事件
        private void btnMaintenance_Click(object sender, EventArgs e)
        {
            // This catch only sees failures while building the address, because browser launch
            // errors are caught inside OpenUrlInDefaultBrowser.
            try
            {
                // 构建设备维保系统的URL
                string maintenanceUrl = $"{PublicClass.dataEntity.MesApiUrl}/home/login";
                
                // 在默认浏览器中打开设备维保系统URL
                OpenUrlInDefaultBrowser(maintenanceUrl, "设备维保系统");
            }
            catch (Exception ex)
            {
                MessageBox.Show($"设备维保按钮点击事件处理时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 追溯记录按钮点击事件
        private void btnTraceRecord_Click(object sender, EventArgs e)
        {
            // Builds the same /home/login address as the maintenance button.
            try
            {
                // 构建追溯记录系统的URL
                string traceRecordUrl = $"{PublicClass.dataEntity.MesApiUrl}/home/login";
                
                // 在默认浏览器中打开追溯记录系统URL
                OpenUrlInDefaultBrowser(traceRecordUrl, "追溯记录系统");
            }
            catch (Exception ex)
            {
                MessageBox.Show($"追溯记录按钮点击事件处理时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 在默认浏览器中打开URL
        private void OpenUrlInDefaultBrowser(string url, string title)
        {
            try
            {
                // UseShellExecute = true makes Windows pass the URL to the registered default
                // browser; without the shell, Process.Start would treat the URL as a file to
                // execute.
                System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo
                {
                    FileName = url,
                    UseShellExecute = true
                });
            }
            catch (Exception ex)
            {
                MessageBox.Show($"打开浏览器时发生错误：{ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // 设备按钮点击事件
        private void BtnDevStatus_Click(object sender, EventArgs e)
        {
            // 点击设备按钮也打开弹窗，便于查看更多选项
            frmDevStatus.ShowAsPopup((Control)sender, this);
        }
        
        // 设备按钮鼠标按下事件 - 右键打开弹窗
        private void BtnDevStatus_MouseDown(object sender, MouseEventArgs e)
        {
            // Only the right button opens the status window here; ordinary clicks go to
            // BtnDevStatus_Click. Unlike the constructor, the refresh is called directly rather
            // than through Task.Run.
            if (e.Button == MouseButtons.Right)
            {
                // 右键时先刷新当前状态
                DeviceStatusManager.RefreshCurrentStatusFromServer();
                
                // 右键打开弹窗，使用非模态方式显示
                var frm = new frmDevStatus(true, null);
                // Show returns at once, so the list stays usable while the window is open; every
                // right-click creates another window.
                frm.Show();
            }
        }

        #region IDisposable Support
        /// <summary>
        /// Unhooks the row handler and disposes the grid; setting the field to null lets the null
        /// check skip this on a second pass. Application.Exit then closes every open form, so
        /// closing this list ends the program.
        /// </summary>
        private void frmReport_FormClosing(object sender, FormClosingEventArgs e)
        {
            // 退出时处理事件订阅
            if (fDataGridView1 != null)
            {
                fDataGridView1.RowDoubleClick -= OnRowDoubleClick;
                fDataGridView1.Dispose();
                fDataGridView1 = null;
            }
            // Application.Exit closes this form again; exiting a second time recurses without end under Mono
            if (e.CloseReason != CloseReason.ApplicationExitCall) System.Windows.Forms.Application.Exit();
        }
        protected override void Dispose(bool disposing)
        {
            // components holds only designer-created non-control components; the child controls
            // themselves are disposed by base.Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
