/*
 * Fetches a column layout, filter definitions and paged rows from three configured URLs, builds
 * the grid's columns and a panel of filter inputs from them, and shows the rows the server returns
 * for the chosen filter. LoadDataAsync is the entry point: it loads the columns first, then the
 * filter inputs, which it puts in uiPanel1 and _queryControls, then runs a search from page one. A
 * search turns each filled input's TagString template into a clause and joins the clauses with "
 * and ". It stores the result in _currentCondition and posts it with the page number and page
 * size, and later page changes reuse that stored string. Every request goes through CallServerApi,
 * which uses a synchronous WebClient, shows any error in a message box and returns null.
 * Double-clicks on data cells are raised again as RowDoubleClick, and the GetRowData methods read
 * displayed rows back as name-to-value dictionaries.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Net;
using System.Windows.Forms;
using System.Collections.Specialized;
using Sunny.UI;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace WeightDetection
{
    public partial class FDataGridView : UserControl
    {
        // 公共属性
        public string ColumnApiUrl { get; set; }
        /// <summary>
        /// Receives form fields page, pageSize and conditions by POST; the reply needs a total or
        /// totalCount number and rows under rows, items or data.
        /// </summary>
        public string DataApiUrl { get; set; }
        /// <summary>
        /// Answered by GET with JSON whose success text must be "true" and whose data holds the
        /// condition string parsed by CreateQueryControls.
        /// </summary>
        public string QueryApiUrl { get; set; }
        
        // 添加事件接口
        public event EventHandler<DataGridViewRowDoubleClickEventArgs> RowDoubleClick;
        
        // 添加事件绑定状态标志
        private bool _pageChangedEventBound = false;
        
        // 添加查询条件控件集合
        private Dictionary<string, Control> _queryControls = new Dictionary<string, Control>();
        
        // 添加当前查询条件存储
        private string _currentCondition = "";
        
        /// <summary>
        /// Wires two handlers: pagination changes reload the grid, and cell double-clicks are
        /// raised again to subscribers.
        /// </summary>
        public FDataGridView()
        {
            // Must run first, because every control used below is created inside it.
            InitializeComponent();
            
            // 设置DataGridView不自动生成列
            uiDataGridView1.AutoGenerateColumns = false;
            
            // 确保分页控件只绑定一次事件
            if (uiPagination1 != null && !_pageChangedEventBound)
            {
                // A failure to bind is only written to debug output, so the control still builds
                // but page changes would not reload data.
                try
                {
                    // 绑定分页事件，增加命名空间限定
                    uiPagination1.PageChanged += new UIPagination.OnPageChangeEventHandler(uiPagination1_PageChanged);
                    // The flag is set only after the handler was attached successfully.
                    _pageChangedEventBound = true;
                    Debug.WriteLine("成功绑定PageChanged事件");
                }
                catch (Exception ex)
                {
                    Debug.WriteLine("绑定PageChanged事件失败: " + ex.Message);
                }
            }
            
            // 添加单元格双击事件
            uiDataGridView1.CellDoubleClick += UiDataGridView1_CellDoubleClick;
        }
        
        /// <summary>
        /// 表格单元格双击事件处理
        /// </summary>
        private void UiDataGridView1_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // 确保单击了有效的行
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                // Row and column indexes of -1 mean the column header row or the row header
                // column, and the check above keeps both out, so only real data cells reach
                // subscribers.
                DataGridViewRow row = uiDataGridView1.Rows[e.RowIndex];
                
                // 触发行双击事件
                DataGridViewRowDoubleClickEventArgs args = new DataGridViewRowDoubleClickEventArgs(row, e.RowIndex, e.ColumnIndex);
                // Nothing happens when no handler is subscribed.
                RowDoubleClick?.Invoke(this, args);
            }
        }
        
        /// <summary>
        /// Runs all its steps on the calling thread despite the name. It requires ColumnApiUrl and
        /// DataApiUrl; QueryApiUrl is checked later by LoadQueryConditionsAsync, which shows its
        /// own error but does not stop the search that follows.
        /// </summary>
        public void LoadDataAsync()
        {
            if (string.IsNullOrEmpty(ColumnApiUrl) || string.IsNullOrEmpty(DataApiUrl))
            {
                UIMessageBox.ShowError("API 地址未设置。");
                return;
            }

            if (butSearch != null)
            {
                // Removing before adding leaves exactly one Click handler however often this
                // method or InitializeQueryConditions runs; removing a handler that is not
                // attached does nothing.
                butSearch.Click -= ButSearch_Click;
                butSearch.Click += ButSearch_Click;
            }

            // Columns must exist before any rows load, because LoadGridDataAsync names its
            // DataTable columns after each grid column's DataPropertyName.
            LoadColumnsAsync();
            // Filter inputs must exist before the search, since the search reads its clauses from
            // _queryControls.
            LoadQueryConditionsAsync();
            // The handler ignores sender and e, so nulls are enough to start the first search at
            // page one.
            ButSearch_Click(null, null);
        }

        // 从服务器加载查询条件
        public void LoadQueryConditionsAsync()
        {
            if (string.IsNullOrEmpty(QueryApiUrl))
            {
                UIMessageBox.ShowError("查询条件API地址未设置。");
                return;
            }

            try
            {
                // 使用WebClient进行网络请求
                string responseContent = CallServerApi(QueryApiUrl, "GET");
                // A null reply means CallServerApi has already shown the error, so this returns
                // silently.
                if (string.IsNullOrEmpty(responseContent))
                    return;

                // 解析JSON响应
                JObject responseObj = JObject.Parse(responseContent);

                // 检查响应格式
                if (responseObj["success"]?.ToString() != "true")
                {
                    // The success check compares the token's text case-sensitively, so a missing
                    // success field also counts as failure.
                    UIMessageBox.ShowError("加载查询条件失败：" + (responseObj["msg"]?.ToString() ?? "未知错误"));
                    return;
                }

                // 获取查询条件定义
                string condition = responseObj["data"]?.ToString();
                // An empty data string leaves the existing filter inputs in place.
                if (string.IsNullOrEmpty(condition))
                {
                    UIMessageBox.ShowError("查询条件数据为空");
                    return;
                }
                
                // 生成查询控件
                CreateQueryControls(condition);
                
                Debug.WriteLine("成功加载查询条件: " + condition);
            }
            catch (Exception ex)
            {
                // Malformed JSON from JObject.Parse ends up here as a message box.
                UIMessageBox.ShowError("加载查询条件时发生错误：" + ex.Message);
            }
        }

        // 调用服务器接口
        private string CallServerApi(string url, string method = "GET", NameValueCollection postData = null)
        {
            // Dispose is called when the using block ends, including on the early returns from the
            // catch blocks.
            using (WebClient client = new WebClient())
            {
                try
                {
                    // UTF-8 decodes both DownloadString replies and the bytes returned by
                    // UploadValues.
                    client.Encoding = Encoding.UTF8;

                    string responseContent;

                    // A POST is made only when postData is also supplied; "POST" with null data
                    // falls through to a GET. The method text is compared after ToUpper, so "post"
                    // also counts.
                    if (method.ToUpper() == "POST" && postData != null)
                    {
                        // UploadValues sends the collection form-encoded, and this header states
                        // that content type.
                        client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";

                        byte[] responseBytes = client.UploadValues(url, postData);
                        responseContent = client.Encoding.GetString(responseBytes);
                    }
                    else
                    {
                        // 获取JSON字符串
                        responseContent = client.DownloadString(url);
                    }

                    return responseContent;
                }
                catch (WebException webEx)
                {
                    // Callers never see the exception: they get null and must treat it as a failed
                    // request.
                    UIMessageBox.ShowError("网络请求失败：" + webEx.Message);
                    return null;
                }
                catch (Exception ex)
                {
                    UIMessageBox.ShowError("请求异常：" + ex.Message);
                    return null;
                }
            }
        }

        // 从服务器加载字段信息
        private void LoadColumnsAsync()
        {
            // 使用WebClient进行网络请求
            try
            {
                // 使用WebClient替代WebRequest
                string responseContent = CallServerApi(ColumnApiUrl, "GET");
                
                // Parses the column layout: the reply is cleaned by PreprocessJson, checked for
                // success, and its field list becomes grid columns in the order received.
                if (string.IsNullOrEmpty(responseContent))
                    return;
                    
                // 预处理JSON，去除可能导致解析错误的部分
                responseContent = PreprocessJson(responseContent);
                
                // 解析JSON响应
                JObject responseObj = JObject.Parse(responseContent);

                // 检查响应格式
                if (responseObj["success"]?.ToString() != "true")
                {
                    UIMessageBox.ShowError("加载字段数据失败：" + (responseObj["msg"]?.ToString() ?? "未知错误"));
                    return;
                }

                // 解析数据字段信息
                JArray fieldsArray;
                
                // 处理特殊情况：data[0]是字段数组
                if (responseObj["data"] != null && responseObj["data"].HasValues)
                {
                    // Two shapes are accepted: data holding an array whose first element is the
                    // field list, or data being the field list itself. An empty data array fails
                    // HasValues and shows the format error.
                    if (responseObj["data"][0] is JArray)
                    {
                        // If data is a JSON object rather than an array, the next branch's as-cast
                        // yields null and the not-found error below applies.
                        fieldsArray = responseObj["data"][0] as JArray;
                    }
                    else
                    {
                        // 尝试直接用data作为字段数组
                        fieldsArray = responseObj["data"] as JArray;
                    }
                }
                else
                {
                    UIMessageBox.ShowError("字段数据格式错误");
                    return;
                }

                // The existing columns are kept whenever the method returns before Columns.Clear.
                if (fieldsArray == null || fieldsArray.Count == 0)
                {
                    UIMessageBox.ShowError("没有找到字段数据");
                    return;
                }

                // 清除现有列
                uiDataGridView1.Columns.Clear();

                // 按照字段顺序添加列
                foreach (JObject fieldObj in fieldsArray)
                {
                    // The try covers one column only, so a bad width or sortable value skips that
                    // column and the rest still load. The foreach cast to JObject happens outside
                    // this try, and a non-object entry ends the loop in the outer catch, keeping
                    // only the columns added so far.
                    try
                    {
                        // 从原始JSON结构中提取字段名
                        string fieldName = fieldObj.Value<string>("field") ??
                                         fieldObj.Value<string>("dataIndex") ??
                                         fieldObj.Value<string>("id");
                        
                        // 从原始JSON结构中提取显示标题
                        string caption = fieldObj.Value<string>("title") ??
                                       fieldObj.Value<string>("headerText") ??
                                       fieldName;

                        // The name is taken from field, then dataIndex, then id, and the caption
                        // falls back to the name, so an entry with no name is skipped.
                        if (!string.IsNullOrEmpty(fieldName) && !string.IsNullOrEmpty(caption))
                        {
                            // 创建新列
                            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn
                            {
                                DataPropertyName = fieldName,  // 设置为数据绑定的字段名
                                HeaderText = caption,
                                Name = fieldName
                            };

                            // 处理宽度设置 - 如果指定了宽度，使用固定宽度
                            if (fieldObj["width"] != null)
                            {
                                // Value<int> converts numbers and numeric strings; text it cannot
                                // convert throws and the column is skipped.
                                int width = fieldObj.Value<int>("width");
                                // For example width 120 gives a fixed 120-pixel column, while
                                // width 0 or a negative width is treated like no width at all and
                                // fills the spare space.
                                if (width > 0)
                                {
                                    // 如果指定了具体宽度，使用固定宽度
                                    column.Width = width;
                                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
                                }
                                else
                                {
                                    // 如果没有指定宽度或宽度为0，使用自动填充
                                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                                }
                            }
                            else
                            {
                                // 如果没有指定宽度，默认使用自动填充
                                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                            }


                            // 处理对齐方式
                            string align = fieldObj.Value<string>("align") ?? "left";
                            // Matching is case-insensitive, and any value other than center or
                            // right, including a missing one, gives left alignment for both the
                            // cells and the header.
                            switch (align.ToLower())
                            {
                                case "center":
                                    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                    column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                    break;
                                case "right":
                                    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                                    column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                                    break;
                                default:
                                    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                    column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                    break;
                            }

                            // 设置是否可排序
                            if (fieldObj["sortable"] != null)
                            {
                                // When sortable is absent the column keeps the text column's
                                // default sort mode, which is Automatic.
                                bool sortable = fieldObj.Value<bool>("sortable");
                                column.SortMode = sortable ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                            }

                            // 添加列到DataGridView
                            uiDataGridView1.Columns.Add(column);
                        }
                    }
                    catch (Exception ex)
                    {
                        // 输出错误但继续处理其他列
                        Debug.WriteLine("处理列时出错: " + ex.Message);
                    }
                }
            }
            catch (WebException webEx)
            {
                UIMessageBox.ShowError("无法加载字段数据：" + webEx.Message);
            }
            catch (Exception ex)
            {
                UIMessageBox.ShowError("加载字段数据时发生错误：" + ex.Message);
            }
        }

        /// <summary>
        /// Posts the condition with a 1-based page number and page size. It rebuilds the grid's
        /// DataSource from the reply, syncs the pagination control and reads footer data. Errors
        /// are shown in a message box and leave the current grid in place.
        /// </summary>
        private void LoadGridDataAsync(string condition, int pageIndex,int pageSize)
        {
            try
            {
                // 设置POST请求参数
                 NameValueCollection postData = new NameValueCollection
                 {
                     {
                         "page",  pageIndex.ToString() },
                     {
                         "pageSize", pageSize.ToString() },
                     {
                         "conditions", condition ?? ""
                     }
                 };

                // 使用WebClient进行POST请求
                string responseContent = CallServerApi(DataApiUrl, "POST", postData);

                // An empty reply leaves the grid, pagination and _currentCondition unchanged.
                if (string.IsNullOrEmpty(responseContent))
                    return;

                // 解析JSON响应
                JObject responseObj = JObject.Parse(responseContent);

                // 获取数据总数
                int totalCount = 0;
                // total wins over totalCount, and a reply with neither is rejected before the grid
                // or pager changes.
                if (responseObj["total"] != null)
                {
                    totalCount = responseObj.Value<int>("total");
                }
                else if (responseObj["totalCount"] != null)
                {
                    totalCount = responseObj.Value<int>("totalCount");
                }
                else
                {
                    UIMessageBox.ShowError("无法解析总笔数");
                    return;
                }

                // 解析数据行
                JArray rows = null;
                // The first key found wins, in the order rows, items, data; a key whose value is
                // not an array yields null and is shown as an empty result.
                if (responseObj["rows"] != null)
                {
                    rows = responseObj["rows"] as JArray;
                }
                else if (responseObj["items"] != null)
                {
                    rows = responseObj["items"] as JArray;
                }
                else if (responseObj["data"] != null)
                {
                    rows = responseObj["data"] as JArray;
                }

                // Every DataTable column created here is a string column, and values are written
                // as text.
                if (rows != null && rows.Count > 0)
                {
                    // 构建数据表
                    DataTable dataTable = new DataTable();

                    // 添加列
                    foreach (DataGridViewColumn column in uiDataGridView1.Columns)
                    {
                        // DataTable column names must be unique, so two grid columns bound to the
                        // same field make this throw and end the load in the outer catch.
                        dataTable.Columns.Add(column.DataPropertyName);
                    }

                    // 首先处理表头 - 确保所有行中出现的列都在数据表中
                    foreach (JObject row in rows)
                    {
                        // Properties missing from the column list are added too; with
                        // AutoGenerateColumns off they are not displayed, but GetRowData still
                        // returns them.
                        foreach (JProperty prop in row.Properties())
                        {
                            // 如果这个字段在数据表中不存在，添加该列
                            if (!dataTable.Columns.Contains(prop.Name))
                            {
                                dataTable.Columns.Add(prop.Name);
                            }
                        }
                    }

                    // 添加数据行
                    foreach (JObject row in rows)
                    {
                        // Properties a row lacks stay DBNull in that row.
                        DataRow dataRow = dataTable.NewRow();
                        
                        foreach (JProperty prop in row.Properties())
                        {
                            // 检查此列是否存在于表格中
                            if (dataTable.Columns.Contains(prop.Name))
                            {
                                // 检查是否为null值，将null值正确设置
                                if (prop.Value.Type == JTokenType.Null)
                                {
                                    // JSON null becomes DBNull so the cell shows as empty rather
                                    // than as the text "null".
                                    dataRow[prop.Name] = DBNull.Value;
                                }
                                else
                                {
                                    // Nested objects and arrays are stored as their JSON text.
                                    dataRow[prop.Name] = prop.Value.ToString();
                                }
                            }
                            else
                            {
                                dataRow[prop.Name] = prop.Value.ToString();
                            }
                        }
                        
                        dataTable.Rows.Add(dataRow);
                    }

                    // 绑定数据源
                    uiDataGridView1.DataSource = dataTable;
                }
                else
                {
                    // 如果没有数据，清空表格
                    DataTable emptyTable = new DataTable();
                    // The empty table keeps the grid's columns so the headers stay in place while
                    // no rows show.
                    foreach (DataGridViewColumn column in uiDataGridView1.Columns)
                    {
                        emptyTable.Columns.Add(column.DataPropertyName);
                    }

                    // 添加fields中定义的所有列
                    if (responseObj["fields"] != null)
                    {
                        JArray fields = responseObj["fields"] as JArray;
                        if (fields != null)
                        {
                            // Each fields entry is named the same way as in LoadColumnsAsync,
                            // field, then dataIndex, then id, and names already present are
                            // skipped.
                            foreach (JObject field in fields)
                            {
                                string fieldName = field.Value<string>("field") ??
                                                  field.Value<string>("dataIndex") ??
                                                  field.Value<string>("id");
                                
                                if (!string.IsNullOrEmpty(fieldName) && !emptyTable.Columns.Contains(fieldName))
                                {
                                    emptyTable.Columns.Add(fieldName);
                                }
                            }
                        }
                    }

                    uiDataGridView1.DataSource = emptyTable;
                }

                // 更新分页控件 - 确保在数据加载后进行
                if (uiPagination1 != null)
                {
                    // 暂时禁用事件以防止循环触发
                    uiPagination1.PageChanged -= new UIPagination.OnPageChangeEventHandler(uiPagination1_PageChanged);
                    
                    // 设置分页控件属性，增加命名空间限定
                    uiPagination1.TotalCount = totalCount;
                    // Both values are set while this method's handler is detached, so any
                    // PageChanged raised by these setters does not start another load; removing
                    // with a new delegate works because delegates compare equal by target and
                    // method.
                    uiPagination1.ActivePage = pageIndex;
                    
                    // 重新启用事件
                    uiPagination1.PageChanged += new UIPagination.OnPageChangeEventHandler(uiPagination1_PageChanged);
                }

                // 处理放在表格下方的合计行数据
                if (responseObj["footer"] != null)
                {
                    // A footer that is not an array is ignored.
                    JArray footerArray = responseObj["footer"] as JArray;
                    if (footerArray != null)
                    {
                        // 处理footer数据，例如在表格底部显示合计行
                        ProcessFooterData(footerArray);
                    }
                }
            }
            catch (WebException webEx)
            {
                UIMessageBox.ShowError("无法加载数据：" + webEx.Message);
            }
            catch (Exception ex)
            {
                UIMessageBox.ShowError("加载数据时发生错误：" + ex.Message);
            }
        }

        /// <summary>
        /// 处理表格底部合计行数据
        /// </summary>
        /// <param name="footerArray">合计行数据</param>
        private void ProcessFooterData(JArray footerArray)
        {
            // Only the first footer entry is looked at, and an entry that is not an object is
            // ignored; errors go to debug output only.
            try
            {
                // 取合计行中的第一行
                if (footerArray.Count > 0)
                {
                    JObject footerRow = footerArray[0] as JObject;
                    if (footerRow != null)
                    {
                    }
                }
            }
            catch (Exception ex)
            {
                Debug.WriteLine("处理footer数据时出错: " + ex.Message);
            }
        }

        // 创建查询条件控件
        public void CreateQueryControls(string condition)
        {
            // Parses a semicolon-separated list of items of the form label|template|type, with an
            // optional fourth part for yes/no options. Each item becomes a label and an input in
            // uiPanel1, keyed in _queryControls by its com_N name. The template's ? is later
            // replaced by the input's value, and * by a range's end date.
            if (string.IsNullOrEmpty(condition))
                return;

            // 清除现有的查询控件集合
            ClearQueryControls();
            
            // 获取查询面板中需要移除的控件
            List<Control> removeList = new List<Control>();
            // All controls are collected first and removed afterwards, so the Controls collection
            // is not changed while it is being enumerated.
            foreach (Control c in uiPanel1.Controls)
            {
                if (c != butSearch)
                {
                    removeList.Add(c);
                }
            }
            
            foreach (Control c in removeList)
            {
                uiPanel1.Controls.Remove(c);
                // Removed controls are disposed so their window handles are freed.
                c.Dispose();
            }

            // 定义控件位置和大小
            int startX = 10;
            int startY = 8;
            // Each visible item moves down 42 pixels; hidden items do not move the position.
            int verticalSpacing = 42;

            // 解析条件字符串
            // 示例：业务日期:cl_DATE|date1;业务部门:cl_deptID|uiTextBox1;
            string[] conditionItems = condition.Split(';');

            // index counts every split item, empty or skipped ones included, so "a|x|t;;b|y|t"
            // yields com_1 and com_3.
            int index = 0;
            int maxIndex = 0;

            foreach (string item in conditionItems)
            {
                index++;
                if (string.IsNullOrEmpty(item.Trim()))
                    continue;

                // 格式为"名称:字段|类型"
                string[] itemParts = item.Split('|');
                // Items with fewer than three parts are dropped, but they still use up an index
                // number.
                if (itemParts.Length < 3)
                    continue;

                // An empty label makes a hidden text box that still feeds the search; machineid,
                // usercode and username are filled from PublicClass, and any other type stays
                // empty, so it adds no clause.
                if ("".Equals(itemParts[0]))///隐藏字段
                {
                    UITextBox textBoxq = new UITextBox();
                    textBoxq.TagString = itemParts[1];
                    textBoxq.Name = "com_" + index.ToString();
                    textBoxq.Visible = false;
                    textBoxq.Text = "";
                    if ("machineid".Equals(itemParts[2]))
                    {
                        textBoxq.Text = PublicClass.dataEntity.MachineName;
                    }
                    else if ("usercode".Equals(itemParts[2]))
                    {
                        textBoxq.Text = PublicClass.CurrentUsercode;
                    }
                    else if ("username".Equals(itemParts[2]))
                    {
                        textBoxq.Text = PublicClass.CurrentUserName;
                    }
                    uiPanel1.Controls.Add(textBoxq);
                    // 保存到查询控件集合中，使用控件名作为键名
                    _queryControls[textBoxq.Name] = textBoxq;
                    continue;
                }

                // 创建标签
                UILabel label = new UILabel();
                // Colons are removed from the label text.
                label.Text = itemParts[0].Replace(":", "");
                label.Location = new Point(startX, startY + 5);
                label.Size = new Size(80, 20);
                label.Font = new Font("宋体",9F);
                uiPanel1.Controls.Add(label);

                // 创建输入控件
                Control inputControl = null;

                // date1 is checked before date because every date1 type also starts with date; it
                // gives a single picker set to today.
                if (itemParts[2].StartsWith("date1", StringComparison.OrdinalIgnoreCase))
                {
                    // 日期选择器
                    UIDatePicker datePicker = new UIDatePicker();
      
                    // 设置默认日期为当前日期
                    if (maxIndex == 0)
                    {
                        datePicker.Value = DateTime.Now.Date;
                    }
                    else
                    {
                        datePicker.Value = DateTime.Now.Date;
                    }

                    datePicker.Location = new Point(startX + 85, startY);
                    datePicker.Size = new Size(230, 32);
                    datePicker.TagString = itemParts[1];
                    datePicker.Name = "com_" + index.ToString();
                    inputControl = datePicker;

                    // maxIndex counts single-date pickers.
                    maxIndex++;
                }
                else if (itemParts[2].StartsWith("date", StringComparison.OrdinalIgnoreCase))
                {
                    // 日期选择器
                    
                    // 创建第一个日期选择器 - 开始日期
                    UIDatePicker datePicker = new UIDatePicker();
                    // A range uses two pickers: the start carries the template in TagString and
                    // the end supplies the * value.
                    datePicker.Location = new Point(startX + 85, startY);
                    datePicker.Size = new System.Drawing.Size(120, 32);
                    datePicker.TagString = itemParts[1];
                    datePicker.Name = "com_" + index.ToString();
                    
                    // 设置默认日期为当年开始和当前日期
                    datePicker.Value = new DateTime(DateTime.Now.Year, 1, 1);
                    // Both range pickers are registered here directly, so inputControl stays null
                    // and the shared add below is skipped for ranges.
                    uiPanel1.Controls.Add(datePicker);
                    _queryControls[datePicker.Name] = datePicker;

                    // 添加表示范围的标签
                    UILabel toLabel = new UILabel();
                    toLabel.Text = "至";
                    // The start picker spans x+85 to x+205, so this label sits in the gap before
                    // the end picker at x+260.
                    toLabel.Location = new Point(startX + 230, startY + 5);
                    toLabel.Size = new System.Drawing.Size(20, 20);
                    toLabel.Font = new Font("宋体", 9F);
                    uiPanel1.Controls.Add(toLabel);

                    // 创建第二个日期选择器 - 结束日期
                    UIDatePicker endDatePicker = new UIDatePicker();
                    endDatePicker.Location = new Point(startX + 260, startY);
                    endDatePicker.Size = new System.Drawing.Size(120, 32);
                    // The end picker has no TagString, and its name starts with end_, so
                    // GetQueryValue reads it only through its start picker.
                    endDatePicker.Name = "end_com_" + index.ToString();

                    endDatePicker.Value = DateTime.Now.Date;
                    uiPanel1.Controls.Add(endDatePicker);
                    _queryControls[endDatePicker.Name] = endDatePicker;
                }
                else if (itemParts[2].StartsWith("storeroom", StringComparison.OrdinalIgnoreCase) ||
                         itemParts[2].StartsWith("paytype", StringComparison.OrdinalIgnoreCase) ||
                         itemParts[2].StartsWith("comyesno", StringComparison.OrdinalIgnoreCase) || 
                         itemParts[2].StartsWith("chkyesno", StringComparison.OrdinalIgnoreCase))
                {
                    // 下拉选择框
                    UIComboBox comboBox = new UIComboBox();
                    comboBox.Location = new Point(startX + 85, startY);
                    comboBox.Size = new System.Drawing.Size(230, 32);
                    comboBox.TagString = itemParts[1];
                    // Option lists are fixed for storeroom and paytype; yes/no types can list
                    // their own options in the fourth part.
                    comboBox.Name = "com_" + index.ToString();

                    // 根据类型添加选项
                    if (itemParts[2].StartsWith("storeroom", StringComparison.OrdinalIgnoreCase))
                    {
                        // 仓库选项
                        comboBox.Items.AddRange(new object[] { "仓库A", "仓库B", "仓库C" });
                    }
                    else if (itemParts[2].StartsWith("paytype", StringComparison.OrdinalIgnoreCase))
                    {
                        // 结算方式选项
                        comboBox.Items.AddRange(new object[] { "现金", "支票", "转账" });
                    }
                    else if (itemParts[2].StartsWith("comyesno", StringComparison.OrdinalIgnoreCase) ||
                             itemParts[2].StartsWith("chkyesno", StringComparison.OrdinalIgnoreCase))
                    {
                        // YesNO
                        if (itemParts.Length == 4 )
                        {
                            // Options look like key=text joined by ^. For example "1=Yes^0=No"
                            // adds Yes and No, and entries without exactly one = are skipped; the
                            // key is dropped, so the template later gets the displayed text.
                            string[] splits = itemParts[3].Split('^');
                            foreach (string spl in splits)
                            {
                                string[] sp2 = spl.Split('=');
                                if (sp2.Length == 2)
                                {
                                    comboBox.Items.Add(sp2[1]);
                                }
                            }
                        }
                        else
                        {
                            // 是否选项
                            comboBox.Items.AddRange(new object[] { "是", "否" });
                        }
                    }

                    inputControl = comboBox;
                }
                else
                {
                    // 默认为文本框
                    UITextBox textBox = new UITextBox();
                    textBox.Location = new Point(startX + 85, startY);
                    textBox.Size = new Size(230, 32);
                    textBox.TagString = itemParts[1];
                    textBox.Name = "com_" + index.ToString();
                    textBox.Text = "";
                    inputControl = textBox;
                }

                // Only ranges leave inputControl null.
                if (inputControl != null)
                {
                    uiPanel1.Controls.Add(inputControl);
                    // 保存到查询控件集合中，使用控件名作为键名
                    _queryControls[inputControl.Name] = inputControl;
                }

                // 更新起始位置
                if (itemParts[2].StartsWith("date", StringComparison.OrdinalIgnoreCase))
                {
                    // Both branches add the same spacing, so every visible item takes one 42-pixel
                    // row.
                    startY += verticalSpacing;
                }
                else
                {
                    startY += verticalSpacing;
                }


                // 换行检查
                if (startY + 32 > uiPanel1.Height - 50)
                {
                    // Wraps when the next input's bottom would come within 50 pixels of the panel
                    // bottom. At the designed height of 48 the limit is -2, so every item starts a
                    // new column at y 8. At a height of 200, items at y 8, 50 and 92 fit and the
                    // fourth starts a new column 325 pixels to the right.
                    startY = 8;
                    startX += 325; // 移动到新的一列
                }
            }


            // The panels only ever grow: after a wrap startY is 8, which gives 45, less than the
            // designed 48, so nothing changes.
            int currentBottom = startY + 32 + 5;
            if (currentBottom > uiPanel1.Height)
            {
                // 调整高度以适应内容
                uiPanel1.Height = currentBottom;
                
                // 同时调整searchPanel的高度（如果需要）
                if (searchPanel != null)
                {
                    searchPanel.Height = currentBottom + 5;
                }
            }
        }

        // 清除查询控件
        private void ClearQueryControls()
        {
            
            // 清空控件字典
            _queryControls.Clear();
        }

        // 获取查询控件的值
        public string GetQueryValue(string tag)
        {
            // tag is the control name used as the key in _queryControls, such as com_3; unknown
            // names and end_com_ names return an empty string.
            if (_queryControls.ContainsKey(tag))
            {
                Control control = _queryControls[tag];
                string name = control.Name;
                if (name.StartsWith("com"))
                {

                    UITextBox textBox = control as UITextBox;
                    if (textBox != null)
                    {
                        // An empty text box adds no clause.
                        if (textBox.Text.Equals(""))
                        {
                            return "";
                        }
                        else
                        {
                            // Every ? in the template gets the text with single quotes doubled;
                            // for example template f like '%?%' with text O'Neil gives f like
                            // '%O''Neil%'.
                            return textBox.TagString.Replace("?", textBox.Text.Replace("'", "''"));
                        }

                    }

                    UIComboBox comboBox = control as UIComboBox;
                    if (comboBox != null)
                    {
                        if (comboBox.Text.Equals(""))
                        {
                            return "";
                        }
                        else
                        {
                            // The displayed item text is used, not an option key.
                            return comboBox.TagString.Replace("?", comboBox.Text.Replace("'", "''"));
                        }
                    }

                    // A date picker always returns a clause, because no value counts as empty, so
                    // date filters are always part of the search.
                    UIDatePicker datePicker = control as UIDatePicker;
                    if (datePicker != null)
                    {
                        // Dates are inserted in yyyy-MM-dd form.
                        string tagValue = datePicker.TagString.Replace("?", datePicker.Value.ToString("yyyy-MM-dd"));

                        // A single date (date1) has no end picker.
                        if (this._queryControls.TryGetValue("end_" + tag, out Control datePicker2))
                            tagValue = tagValue.Replace("*", ((UIDatePicker)datePicker2).Value.ToString("yyyy-MM-dd"));

                        return tagValue;

                    }
                }
            }
            return "";
        }

        // 获取所有查询条件的值
        public Dictionary<string, string> GetAllQueryValues()
        {
            // Keys are control names, and only controls that produce a non-empty clause are
            // included.
            Dictionary<string, string> values = new Dictionary<string, string>();

            foreach (var control in _queryControls)
            {
                string value = GetQueryValue(control.Key);
                if (!string.IsNullOrEmpty(value))
                {
                    values[control.Key] = GetQueryValue(control.Key);
                }
            }

            return values;
        }

        // 初始化数据并按照条件查询
        public void InitializeQueryConditions(string condition)
        {
            // 动态创建查询条件控件
            CreateQueryControls(condition);

            // 确保查询按钮事件绑定了查询功能
            if (butSearch != null)
            {
                // Unlike LoadDataAsync, this does not load columns or start a search.
                butSearch.Click -= ButSearch_Click;
                butSearch.Click += ButSearch_Click;
            }
        }

        // 查询按钮点击事件
        private void ButSearch_Click(object sender, EventArgs e)
        {
            // Builds the condition from the current inputs, stores it, and loads page one with the
            // pager's page size.
            try
            {
                // 获取所有查询条件的值
                Dictionary<string, string> queryValues = GetAllQueryValues();

                // 构建条件字符串
                string con = "";

                foreach (var item in queryValues)
                {
                    // 只有当条件值不为空时才添加到查询条件中
                    if (!string.IsNullOrEmpty(item.Value))
                    {
                        // With clauses A and B the result is " and A and B"; with none it stays
                        // empty, so the string sent always either starts with " and " or is empty.
                        con = con + " and " + item.Value;
                    }
                }

                // Stored before loading, so later page changes reuse this filter even if this load
                // fails.
                _currentCondition = con;

                // 使用当前每页条数从第一页加载数据
                LoadGridDataAsync(con, 1, uiPagination1.PageSize);
            }
            catch (Exception ex)
            {
                UIMessageBox.ShowError("查询失败: " + ex.Message);
            }
        }

        // 获取当前日期
        private string GetYearDay()
        {
            // Returns today's date as yyyy-MM-dd, the same as GetNowStr2.
            return DateTime.Now.ToString("yyyy-MM-dd");
        }

        // 获取当前日期
        private string GetNowStr2()
        {
            return DateTime.Now.ToString("yyyy-MM-dd");
        }

        // 获取年初日期
        private string GetYearFirst()
        {
            // Returns 1 January of the current year as yyyy-MM-dd.
            DateTime now = DateTime.Now;
            DateTime firstDay = new DateTime(now.Year, 1, 1);
            return firstDay.ToString("yyyy-MM-dd");
        }

        // 获取字典值（返回默认值）
        private string GetDictionaryValue(string category, string key, string defaultValue)
        {
            // category and key are ignored; defaultValue is always returned.
            return defaultValue;
        }

        // 获取服务器URL（返回空字符串）
        private string GetBaseUri()
        {
            // Always returns an empty string.
            return "";
        }

        // 公共方法，获取指定行的数据
        public Dictionary<string, object> GetRowData(int rowIndex)
        {
            // Indexes are display positions; an out-of-range index returns null.
            if (rowIndex >= 0 && rowIndex < uiDataGridView1.Rows.Count)
            {
                Dictionary<string, object> rowData = new Dictionary<string, object>();
                
                // 从DataTable中获取数据
                DataTable dt = uiDataGridView1.DataSource as DataTable;
                if (dt != null)
                {
                    // An index past the table's rows gives an empty dictionary rather than null.
                    if (rowIndex < dt.Rows.Count)
                    {
                        // 排序后表格行与DataTable行顺序不同，按表格行绑定的数据取
                        DataRow row = ((DataRowView)uiDataGridView1.Rows[rowIndex].DataBoundItem).Row;
                        // Every DataTable column is copied, including ones not shown in the grid.
                        foreach (DataColumn column in dt.Columns)
                        {
                            object value = row[column.ColumnName];
                            rowData[column.ColumnName] = value ?? DBNull.Value;
                        }
                    }
                }
                else
                {
                    // 如果不是DataTable数据源，尝试从GridView单元格获取
                    DataGridViewRow gridRow = uiDataGridView1.Rows[rowIndex];
                    // Without a DataTable source, values come from the cells and are keyed by each
                    // column's DataPropertyName.
                    foreach (DataGridViewColumn column in uiDataGridView1.Columns)
                    {
                        if (column.DataPropertyName != null)
                        {
                            object value = gridRow.Cells[column.Index].Value;
                            rowData[column.DataPropertyName] = value ?? DBNull.Value;
                        }
                    }
                }
                
                return rowData;
            }
            
            return null;
        }
        
        // 公共方法，获取当前选中行的数据
        public Dictionary<string, object> GetSelectedRowData()
        {
            // With no current row this returns null.
            if (uiDataGridView1.CurrentRow != null)
            {
                return GetRowData(uiDataGridView1.CurrentRow.Index);
            }
            
            return null;
        }
        
        // 公共方法，获取所有行的数据
        public List<Dictionary<string, object>> GetAllRowsData()
        {
            List<Dictionary<string, object>> allRows = new List<Dictionary<string, object>>();
            
            // Rows come back in display order, so after sorting they follow the sorted view.
            for (int i = 0; i < uiDataGridView1.Rows.Count; i++)
            {
                Dictionary<string, object> rowData = GetRowData(i);
                if (rowData != null)
                {
                    allRows.Add(rowData);
                }
            }
            
            return allRows;
        }

        // 对JSON做预处理，去除可能导致解析错误的部分
        private string PreprocessJson(string json)
        {
            
            // Applied only to the column-layout reply. For example
            // {"title":"x","formatter":eval(f)} loses the eval part in step one, leaving
            // {"title":"x",}, and step three removes the trailing comma to give {"title":"x"}. The
            // eval pattern stops at the first ), and the comma rules also act inside string
            // values.
            try {
                // 1. 去除formatter属性中的eval代码
                json = Regex.Replace(json, @"""formatter"":\s*eval\([^)]+\),?", "", RegexOptions.IgnoreCase);
                
                // 2. 去除templet属性中包含eval的部分
                json = Regex.Replace(json, @"""templet"":\s*""[^""]*eval[^""]*"",?", "", RegexOptions.IgnoreCase);
                
                // 3. 修正尾随逗号问题
                json = Regex.Replace(json, @",\s*}", "}");
                json = Regex.Replace(json, @",\s*]", "]");
                
                // json is reassigned after each step, so the catch returns the text as changed by
                // the steps that completed.
                return json;
            } catch {
                // 如果预处理失败，直接返回原始JSON
                return json;
            }
            

        
        }

        // 分页控件的页码变化事件
        private void uiPagination1_PageChanged(object sender, object pagingSource, int pageIndex, int count)
        {
            // 检查是否正确传入了当前页码
            Debug.WriteLine(string.Format("分页变化: 第{0}页, 每页{1}条", pageIndex, count));
            
            // count is the pager's page size, and _currentCondition keeps the last search's filter
            // even if the inputs have changed since.
            try
            {
                // 确保使用正确的页码获取数据
                LoadGridDataAsync(_currentCondition, pageIndex, count);
            }
            catch (Exception ex)
            {
                Debug.WriteLine("分页加载数据失败: " + ex.Message);
                // LoadGridDataAsync handles its own errors, so this mainly catches failures
                // outside it.
                UIMessageBox.ShowError("分页加载数据失败: " + ex.Message);
            }
        }

        // 公共方法，获取当前参数并刷新数据
        public void RefreshData()
        {
            // Re-reads the current inputs rather than reusing _currentCondition and returns to
            // page one.
            ButSearch_Click(null, null);
        }
    }
}
