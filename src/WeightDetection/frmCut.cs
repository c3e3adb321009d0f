/*
 * Lists cut work orders in a paged grid and opens a modal cutting window for the one the operator
 * picks. The constructor builds the controls and grid columns. Load sets the default date range
 * and runs the first query, and the search button reruns it. LoadBillData sends the order-number
 * text, both date-picker texts and a status chosen by the switch to PublicClass.QueryBill, keeps
 * the rows in _billList and binds them to the grid. A row double-click and the start button both
 * pass the row's billcode and dyeitem2code to OpenJobForm, which builds the window through the
 * overridable CreateJobForm and shows it modally.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Windows.Forms;
using Sunny.UI;
using System.Drawing;
using System.Drawing.Printing;
using System.Diagnostics;
using Label = System.Windows.Forms.Label;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using static WeightDetection.PublicClass;


namespace WeightDetection
{
    public partial class frmCut : UIForm

    {
        
        /// <summary>
        /// Rows from the last query. A successful query replaces the list, and a failed one clears
        /// it.
        /// </summary>
        private List<BillData> _billList = new List<BillData>();
        private string mUserName = "";
        /// <summary>
        /// Passed unchanged, with mUserName, to each cutting window. Both fall back to a
        /// placeholder when the constructor gets null or empty.
        /// </summary>
        string mUserCode = string.Empty;

        /// <summary>
        /// 构造函数
        /// </summary>
        public frmCut(string userName, string userCode)
        {
            // Any exception is shown and then rethrown, so the caller's construction fails instead
            // of returning a half-built form.
            try
            {
                // 先初始化所有控件
                InitializeComponent();

                // 设置窗体属性
                if (string.IsNullOrEmpty(userName))
                {
                    // The placeholder appears in the title and is also passed on to every cutting
                    // window.
                    userName = "未知用户";
                }

                if (string.IsNullOrEmpty(userCode))
                {
                    userCode = "未知代码";
                }

                this.Text = "切割程序 操作人：" + userName;

                mUserName = userName;
                mUserCode = userCode;

                // 最大化窗口
                this.WindowState = FormWindowState.Maximized;

                // 初始化fzGrid组件
                InitializeFzGrids();
            }
            catch (Exception ex)
            {
                MessageBox.Show($"窗体初始化失败: {ex.Message}", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
                throw;
            }
        }

        /// <summary>
        /// Errors here are reported as a warning and swallowed, so the form still opens.
        /// </summary>
        private void InitializeFzGrids()
        {
            try
            {
                // 初始化工单列表fzGrid
                InitializeBillGrid();
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"初始化fzGrid组件失败: {ex.Message}");
                MessageBox.Show($"初始化表格组件失败: {ex.Message}", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void InitializeBillGrid()
        {
            try
            {
                // Guards against a missing grid; the form then opens without columns or the
                // double-click handler.
                if (gridBill == null)
                {
                    System.Diagnostics.Debug.WriteLine("gridBill is null");
                    return;
                }

                // 关闭自动创建列，使用手动定义的列
                gridBill.AutoCreateColumns = false;

                // 清除现有列
                gridBill.ClearColumns(false);

                // 添加工单列表的列定义

                gridBill.AddColumn("billcode", "工单号", 120, 1);
                // Each call maps a BillData property to a header, width and display order. Headers
                // need not echo the property name: companyname is shown under the cutting-program
                // header.
                gridBill.AddColumn("companyname", "切割程序号", 150, 2);
                gridBill.AddColumn("dyeitemname", "项目名称", 200, 3);
                gridBill.AddColumn("dyeitemspec", "规格", 150, 4);
                gridBill.AddColumn("dyeitemweight", "层数", 80, 5);
                gridBill.AddColumn("dyeitemtemper", "工艺", 100, 6);
                gridBill.AddColumn("expgoodscount", "切割次数", 100, 7);

                // 订阅双击事件
                gridBill.RowDoubleClick += new DataGridViewCellEventHandler(GridBill_RowDoubleClick);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"初始化BillGrid失败: {ex.Message}");
                MessageBox.Show($"初始化工单表格失败: {ex.Message}", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Any close not started by Application.Exit calls Application.Exit, so closing this window
        /// ends the program. The check keeps Exit from being called again while Exit itself is
        /// closing the forms.
        /// </summary>
        private void FrmCut_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // 关闭窗体时退出程序（Application.Exit 关闭窗体时不再重复退出）
                if (e.CloseReason != CloseReason.ApplicationExitCall) Application.Exit();
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"窗体关闭处理失败: {ex.Message}");
            }
        }

        /// <summary>
        /// 工单列表双击事件处理
        /// </summary>
        private void GridBill_RowDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // 获取选中行的数据
                BillData selectedBill = gridBill.GetRowDataByIndex(e.RowIndex) as BillData;
                // A row whose data is not a BillData, or has no billcode, shows an error instead
                // of opening a window.
                if (selectedBill != null && !string.IsNullOrEmpty(selectedBill.billcode))
                {
                    // 打开切割窗体，传递工单号和切割代码
                    OpenJobForm(selectedBill.billcode, selectedBill.dyeitem2code);
                }
                else
                {
                    FormEx.ShowErrorDialog2(this, "无法获取选中的工单信息！", false);
                }
            }
            catch (Exception ex)
            {
                FormEx.ShowErrorDialog2(this, $"处理双击事件时发生异常: {ex.Message}", false);
            }
        }

        /// <summary>
        /// 打开frmCutWin窗体
        /// </summary>
        /// <param name="jobId">工单号</param>
        private void OpenJobForm(string jobId, string cutCode)
        {
            try
            {
                if (string.IsNullOrEmpty(jobId))
                {
                    FormEx.ShowErrorDialog2(this, "工单号不能为空！", false);
                    return;
                }

                // 创建并显示切割窗体（frmCheck 为检验窗体），传递工单号
                Form jobForm = CreateJobForm(this.mUserName, this.mUserCode, jobId, cutCode);

                // 显示窗体
                jobForm.ShowDialog();
                // ShowDialog returns only after the cutting window closes. Dispose follows because
                // a form shown modally is not disposed when it closes.
                jobForm.BringToFront();
                jobForm.Focus();
                jobForm.Dispose();
            }
            catch (Exception ex)
            {
                FormEx.ShowErrorDialog2(this, $"打开切割窗体失败: {ex.Message}", false);
            }
        }

        /// <summary>
        /// Subclasses can override this to supply another window. The default passes the operator
        /// to frmCutWin's constructor and the order and cut code to SetJobId before the window is
        /// shown.
        /// </summary>
        protected virtual Form CreateJobForm(string userName, string userCode, string jobId, string cutCode)
        {
            frmCutWin frm = new frmCutWin(userName, userCode);
            frm.SetJobId(jobId, cutCode);
            return frm;
        }

        /// <summary>
        /// 窗体加载事件
        /// </summary>
        private void frmCut_Load(object sender, EventArgs e)
        {
            // The dates must be set before LoadBillData, because the query reads bDate.Text and
            // eDate.Text.
            try
            {
                // 固定设置日期时间
                SetDefaultDates();

                // 加载工单数据
                LoadBillData();
            }
            catch (Exception ex)
            {
                FormEx.ShowErrorDialog2(this, $"窗体加载失败: {ex.Message}", false);
            }
        }

        /// <summary>
        /// 设置默认的日期查询条件
        /// </summary>
        private void SetDefaultDates()
        {
            try
            {
                // 设置开始时间为当前月份的第一天
                DateTime firstDayOfMonth = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                bDate.Value = firstDayOfMonth;
                // Text is set as well as Value because the query sends Text. On the 17th of a
                // month, for example, the range runs from the 1st to the 17th of that month.
                bDate.Text = firstDayOfMonth.ToString("yyyy-MM-dd");

                // 设置结束时间为今天
                DateTime today = DateTime.Today;
                eDate.Value = today;
                eDate.Text = today.ToString("yyyy-MM-dd");
            }
            catch (Exception ex)
            {
                // 如果设置失败，使用简单的日期格式
                try
                {
                    // The fallback covers the last 30 days and sets only Value, leaving Text to
                    // the picker.
                    bDate.Value = System.DateTime.Today.AddDays(-30);
                    eDate.Value = System.DateTime.Today;
                }
                catch
                {
                    System.Diagnostics.Debug.WriteLine($"设置默认日期失败: {ex.Message}");
                }
            }
        }

        /// <summary>
        /// 加载工单数据
        /// </summary>
        private void LoadBillData()
        {
            try
            {
                // Null or blank input becomes an empty string before it is sent.
                string jobId = query?.Text?.Trim() ?? "";
                string apptype = "切割完成";
                // 如果开启检验，则查询 切割开始
                if(uiReview.Active)
                {
                    // The switch's active state, labelled as waiting for cutting, queries the
                    // cut-started status. The inactive state queries the cut-finished status.
                    apptype = "切割开始";
                }

                // 调用PublicClass的QueryBill方法
                var response = PublicClass.QueryBill(
                    jobId,
                    bDate.Text,
                    eDate.Text,
                    apptype,
                    ""
                );

                // 检查查询结果
                if (response != null && response.code == "0")
                {
                    // 获取工单数据列表
                    _billList = response.data ?? new List<BillData>();

                    // Reached only when the response exists and its code is "0". A null data list
                    // is treated as empty.
                    if (_billList.Count > 0)
                    {

                        // 如果自动创建列没启用，才需要手动绑定数据
                        if (!gridBill.AutoCreateColumns)
                        {
                            // Rows are copied into a List<object> for binding. This runs only
                            // while AutoCreateColumns is false, as InitializeBillGrid leaves it.
                            gridBill.BindData(_billList.Cast<object>().ToList());
                        }

                        // 强制刷新表格显示
                        gridBill.Refresh();
                    }
                    else
                    {
                        // With no rows, the grid is unbound rather than bound to an empty list.
                        gridBill.DataSource = null;
                    }
                }
                else
                {
                    // A null response shows the fallback text in the message.
                    FormEx.ShowErrorDialog2(this, $"加载工单失败: {response?.msg ?? "未知错误"}", false);
                    // 清空显示
                    _billList.Clear();
                    gridBill.DataSource = null;
                }
            }
            catch (Exception ex)
            {
                FormEx.ShowErrorDialog2(this, $"加载工单时发生异常: {ex.Message}", false);
                // 清空显示
                _billList.Clear();
                gridBill.DataSource = null;
            }
        }

        private void frmCut_Resize(object sender, EventArgs e)
        {
            try
            {
                // 确保空值检查和合理的大小调整逻辑
                if (uiTabControl1 != null && this.ClientSize.Width > 50 && this.ClientSize.Height > 170)
                {
                    // The tab control is kept 50 pixels narrower and 170 pixels shorter than the
                    // client area, at (5, 115) below the search panel. A 1304×800 client, for
                    // example, gives 1254×630. Client areas at or under those margins leave it
                    // unchanged.
                    uiTabControl1.Size = new Size(this.ClientSize.Width - 50, this.ClientSize.Height - 170);
                    uiTabControl1.Location = new Point(5, 115);
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"窗体大小调整失败: {ex.Message}");
            }
        }

        private void BtnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                LoadBillData();
            }
            catch (Exception ex)
            {
                FormEx.ShowErrorDialog2(this, $"搜索失败: {ex.Message}", false);
            }
        }

        /// <summary>
        /// Only the order-list tab supplies a selection. On any other tab billCode stays empty, and
        /// the second error message is shown.
        /// </summary>
        private void BtnStartCut_Click(object sender, EventArgs e)
        {
            string billCode = "";
            string cutCode = "";

            // 检查当前选中的选项卡
            if (uiTabControl1.SelectedTab == tabPage1) // 工单列表选项卡
            {
                // 获取工单列表的完整数据
                if (gridBill.GetSelectedRowDataFromTable() is BillData selectedBill)
                {
                    // Null fields become empty strings, and an empty billcode falls through to the
                    // generic error below.
                    billCode = selectedBill.billcode ?? "";
                    cutCode = selectedBill.dyeitem2code ?? "";
                }
                else
                {
                    FormEx.ShowErrorDialog2(this, "请先在工单列表中选择要切割的工单！", false);
                    return;
                }
            }

            // 获取到工单号后打开切割窗体
            if (!string.IsNullOrEmpty(billCode))
            {
                OpenJobForm(billCode, cutCode);
            }
            else
            {
                FormEx.ShowErrorDialog2(this, "请先选择要切割的工单！", false);
            }
        }
    }
}
