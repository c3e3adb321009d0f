/*
 * A paged grid control that takes a List<object> through DataSource or BindData and keeps that
 * list in _allData. On each page change it copies the visible slice into a new DataTable by
 * reflection and binds that table to the inner grid. UpdatePagination recomputes the page count,
 * clamps the current page, refreshes the label, buttons and size combo, and raises
 * PaginationChanged. Column layout and grid flags go to a JSON file, grid\<Name>.json, whose path
 * is set on Load. That file is rewritten on every column width change and read back, rebuilding
 * the columns, before every page bind. The selection helpers map a page row back to the source
 * list with (page - 1) * pageSize + row.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Newtonsoft.Json;

namespace WeightDetection
{
    /// <summary>
    /// fzGrid数据表格控件 - 基于UIDataGridView的增强版数据表格控件
    /// <para>功能特性：</para>
    /// <list type="bullet">
    /// <item><description>分页显示支持</description></item>
    /// <item><description>列配置动态管理和自动保存</description></item>
    /// <item><description>JSON格式配置文件存储</description></item>
    /// <item><description>数据绑定和自动列生成</description></item>
    /// <item><description>行选择和双击事件处理</description></item>
    /// <item><description>完整的配置导入导出功能</description></item>
    /// </list>
    /// <para>配置文件格式：JSON格式，包含网格属性和列配置信息</para>
    /// <para>使用场景：需要显示大量数据并支持分页、列配置持久化的应用场景</para>
    /// </summary>
    public partial class fzGrid : UserControl, ISupportInitialize
    {
        #region 私有字段

        /// <summary>
        /// Relative path of the JSON layout file. It stays null until Load, ConfigFilePath or
        /// UpdateConfigFilePath assigns it, and while it is null or empty the DataSource setter and
        /// BindCurrentPageData skip loading the file.
        /// </summary>
        private string _configFilePath;
        /// <summary>
        /// Default of 10 matches combo index 1, which InitializeControl selects. It is the divisor
        /// in UpdatePagination, so a value of zero makes that division throw.
        /// </summary>
        private int _pageSize = 10;
        /// <summary>
        /// One-based page number, kept within 1.._totalPages by UpdatePagination.
        /// </summary>
        private int _currentPage = 1;
        /// <summary>
        /// Zero only until the constructor's first UpdatePagination call; after that it is at least
        /// 1, even with no records.
        /// </summary>
        private int _totalPages = 0;
        /// <summary>
        /// Count of _allData for list sources or row count for DataTable sources; it drives the
        /// page count and whether the pagination panel shows.
        /// </summary>
        private int _totalRecords = 0;
        /// <summary>
        /// Holds the caller's list by reference, not a copy, so Clear() also empties the list the
        /// caller passed in. List sources replace it, and a DataTable source empties it.
        /// </summary>
        private List<object> _allData = new List<object>();
        private bool _showPagination = true;

        #endregion 私有字段

        #region 公共属性

        /// <summary>
        /// 获取或设置每页记录数
        /// </summary>
        [Category("fzGrid"), Description("每页记录数")]
        public int PageSize
        {
            // Reading returns the stored size; see the setter for what a write triggers.
            get => _pageSize;
            set
            {
                // Setting only reclamps the page and syncs the label, buttons and combo; the rows
                // already bound stay until the next bind. Sizes other than 5, 10, 20 and 50 make
                // the combo show "10". LoadConfigurationFromJson also writes this property.
                _pageSize = value;
                UpdatePagination();
            }
        }

        /// <summary>
        /// 获取当前页码
        /// </summary>
        [Category("fzGrid"), Description("当前页码")]
        public int CurrentPage
        {
            // One-based page that PreviousPage, NextPage, GoToPage and the data setters change.
            get => _currentPage;
            private set => _currentPage = value;
        }

        /// <summary>
        /// 获取总页数
        /// </summary>
        [Category("fzGrid"), Description("总页数")]
        public int TotalPages
        {
            // Always at least 1 once the control is built, including when there are no records.
            get => _totalPages;
            private set => _totalPages = value;
        }

        /// <summary>
        /// 获取总记录数
        /// </summary>
        [Category("fzGrid"), Description("总记录数")]
        public int TotalRecords
        {
            // Row count that the page count and panel visibility are computed from.
            get => _totalRecords;
            private set => _totalRecords = value;
        }

        /// <summary>
        /// 获取或设置是否显示分页控件
        /// </summary>
        [Category("fzGrid"), Description("是否显示分页控件")]
        public bool ShowPagination
        {
            get => _showPagination;
            set
            {
                // The panel also stays hidden while there are no records; see
                // UpdatePaginationVisibility.
                _showPagination = value;
                UpdatePaginationVisibility();
            }
        }

        /// <summary>
        /// 获取或设置列集合，用于序列化
        /// </summary>
        [Category("fzGrid"), Description("获取或设置列集合")]
        public DataGridViewColumnCollection Columns
        {
            // Exposes the inner grid's live collection, so edits change the grid at once.
            // LoadConfigurationFromJson clears and replaces these columns, and BindCurrentPageData
            // builds its table from them.
            get => uiDataGridView1.Columns;
        }

        /// <summary>
        /// 获取或设置是否自动保存配置
        /// </summary>
        [Category("fzGrid"), Description("是否自动保存配置")]
        public bool AutoSaveConfiguration { get; set; } = false;

        /// <summary>
        /// 获取或设置是否自动创建列
        /// </summary>
        [Category("fzGrid"), Description("是否自动创建列")]
        public bool AutoCreateColumns { get; set; } = true;

        /// <summary>
        /// 获取或设置数据源，重写基类属性以处理分页
        /// 当设置为List&lt;object&gt;类型时，会自动启用分页功能
        /// 当设置为DataTable类型时，会直接显示数据不分页
        /// </summary>
        [Category("fzGrid"), Description("数据源")]
        public object DataSource
        {
            // For list input this returns the page DataTable built by BindCurrentPageData, not the
            // list that was assigned.
            get => uiDataGridView1.DataSource;
            set
            {
                if (value is List<object> listData)
                {
                    // Example: a list of 23 items with page size 10 gives 23 records, 3 pages, and
                    // page 1 showing items 0-9.
                    _allData = listData;
                    _totalRecords = _allData.Count;
                    // Reset before UpdatePagination so the clamp starts from page 1 rather than
                    // the page of the previous source.
                    _currentPage = 1;
                    UpdatePagination();
                    // On an empty list BindCurrentPageData returns at once, so the rows of the
                    // previous list are cleared here while the counts drop to zero and the panel hides.
                    if (_allData.Count == 0) uiDataGridView1.DataSource = null;
                    BindCurrentPageData();
                    UpdatePaginationVisibility();
                }
                else
                {
                    // Any non-list value is bound to the inner grid as is, without paging. Other
                    // values leave _allData with the last list; a DataTable empties it, so
                    // paging and the selection helpers no longer reach that list's items.
                    uiDataGridView1.DataSource = value;
                    if (value is DataTable dataTable)
                    {
                        _allData = new List<object>();
                        // A DataTable is shown whole. Its row count only feeds the page label and
                        // panel visibility, so 45 rows at size 10 show all 45 rows under a label
                        // of 5 pages.
                        _totalRecords = dataTable.Rows.Count;
                        _currentPage = 1;
                        UpdatePagination();
                        UpdatePaginationVisibility();
                        
                        // Saved columns are restored only when binding left the grid with no
                        // columns at all and a path is known.
                        if (uiDataGridView1.Columns.Count == 0 && !string.IsNullOrEmpty(_configFilePath))
                        {
                            System.Diagnostics.Debug.WriteLine("绑定DataTable时没有列，尝试加载配置...");
                            LoadConfigurationFromFile();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 获取或设置是否允许用户添加行
        /// </summary>
        [Category("fzGrid"), Description("是否允许用户添加行")]
        public bool AllowUserToAddRows
        {
            // Pass-through to the inner grid's AllowUserToAddRows flag; the JSON configuration
            // saves and restores it.
            get => uiDataGridView1.AllowUserToAddRows;
            set => uiDataGridView1.AllowUserToAddRows = value;
        }

        /// <summary>
        /// 获取或设置是否允许用户删除行
        /// </summary>
        [Category("fzGrid"), Description("是否允许用户删除行")]
        public bool AllowUserToDeleteRows
        {
            // Pass-through to the inner grid's AllowUserToDeleteRows flag; the JSON configuration
            // saves and restores it.
            get => uiDataGridView1.AllowUserToDeleteRows;
            set => uiDataGridView1.AllowUserToDeleteRows = value;
        }

        /// <summary>
        /// 获取或设置行标题的单元格样式
        /// </summary>
        [Category("fzGrid"), Description("行标题的默认单元格样式")]
        public DataGridViewCellStyle RowHeadersDefaultCellStyle
        {
            // Reads and writes the inner grid's style object itself, so changes made through the
            // returned style apply to the grid directly.
            get => uiDataGridView1.RowHeadersDefaultCellStyle;
            set => uiDataGridView1.RowHeadersDefaultCellStyle = value;
        }

        /// <summary>
        /// 获取或设置是否允许用户调整行大小
        /// </summary>
        [Category("fzGrid"), Description("是否允许用户调整行大小")]
        public bool AllowUserToResizeRows
        {
            // Pass-through to the inner grid's AllowUserToResizeRows flag; the JSON configuration
            // saves and restores it.
            get => uiDataGridView1.AllowUserToResizeRows;
            set => uiDataGridView1.AllowUserToResizeRows = value;
        }

        /// <summary>
        /// 获取或设置行选择模式
        /// </summary>
        [Category("fzGrid"), Description("行选择模式")]
        public DataGridViewSelectionMode SelectionMode
        {
            // The constructor starts this at FullRowSelect, which the SelectedRows-based helpers
            // below rely on to find a selected row.
            get => uiDataGridView1.SelectionMode;
            set => uiDataGridView1.SelectionMode = value;
        }

        #endregion 公共属性

        #region 事件

        /// <summary>
        /// 行双击事件
        /// 当用户双击表格中的行时触发
        /// </summary>
        public event DataGridViewCellEventHandler RowDoubleClick;

        /// <summary>
        /// 分页变化事件
        /// 当分页状态发生变化时触发（页码、总页数、总记录数、页大小）
        /// </summary>
        public event EventHandler<PaginationEventArgs> PaginationChanged;

        #endregion 事件

        #region ISupportInitialize

        /// <summary>
        /// Suspends layout while the hosting designer code sets properties; EndInit must follow to
        /// resume it.
        /// </summary>
        public void BeginInit()
        {
            this.SuspendLayout();
        }

        public void EndInit()
        {
            // Passing false resumes layout without forcing an immediate layout pass.
            this.ResumeLayout(false);
        }

        #endregion ISupportInitialize

        #region 构造函数和初始化

        public fzGrid()
        {
            // Creates the child controls first; everything below touches them.
            InitializeComponent();

            // 设置默认值
            AutoCreateColumns = true;
            AutoSaveConfiguration = false; // 默认不自动保存

            // 初始化DataGridView属性
            uiDataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            // Single selection keeps SelectedRows to at most one row, which the selection helpers
            // read at index 0.
            uiDataGridView1.MultiSelect = false;

            // Hooks the handlers and computes the initial pagination state: 0 records gives 1
            // page, both buttons disabled and the panel hidden.
            InitializeControl();
            
            // The hosting form's designer code assigns Name after construction, so the file path
            // is worked out on Load rather than here.
            this.Load += FzGrid_Load;
        }

        /// <summary>
        /// Builds a path relative to the current working directory. A control named gridOrders gets
        /// grid\gridOrders.json; an empty Name leaves the path null, so the loads that need a path
        /// are skipped.
        /// </summary>
        private void FzGrid_Load(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(this.Name))
            {
                _configFilePath = Path.Combine("grid", $"{this.Name}.json");
                System.Diagnostics.Debug.WriteLine($"控件加载完成，配置文件路径: {_configFilePath}");
            }
            else
            {
                System.Diagnostics.Debug.WriteLine("控件Name属性为空，使用默认配置");
            }
        }

        private void InitializeControl()
        {
            // Index 1 is the "10" item, matching the default _pageSize. It is set before the
            // SelectedIndexChanged handler is attached, so this first selection does not run the
            // handler.
            cmbPageSize.SelectedIndex = 1;
            btnPrev.Click += BtnPrev_Click;
            btnNext.Click += BtnNext_Click;
            // Runs whenever the combo selection changes after this point, including the selections
            // UpdatePagination makes.
            cmbPageSize.SelectedIndexChanged += CmbPageSize_SelectedIndexChanged;

            // 绑定行双击事件
            uiDataGridView1.CellDoubleClick += UiDataGridView1_CellDoubleClick;

            // Every column width change rewrites the file. Before a path is set the write fails
            // inside SaveConfigurationToFile and is only logged.
            uiDataGridView1.ColumnWidthChanged += UiDataGridView1_ColumnWidthChanged;

            // At this point there are no records, so the label reads page 1 of 1.
            UpdatePagination();
            UpdatePaginationVisibility();
        }

        #endregion 初始化

        #region 事件处理方法

        private void UiDataGridView1_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            // Writes all columns and grid flags, not just the changed width.
            SaveConfiguration();
        }

        /// <summary>
        /// RowIndex is -1 for the column header, so header double-clicks raise nothing.
        /// </summary>
        private void UiDataGridView1_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // 确保双击的是数据行（不是标题行）
            if (e.RowIndex >= 0)
            {
                // 确保行被选中
                if (uiDataGridView1.SelectedRows.Count == 0 ||
                    !uiDataGridView1.SelectedRows.Cast<DataGridViewRow>().Any(r => r.Index == e.RowIndex))
                {
                    // When the clicked row is not already selected, the selection is replaced so
                    // that a RowDoubleClick handler calling GetSelectedRowData gets the clicked
                    // row.
                    uiDataGridView1.ClearSelection();
                    uiDataGridView1.Rows[e.RowIndex].Selected = true;
                }

                // Forwards the grid's own event args; e.RowIndex is relative to the current page,
                // not to the source list.
                RowDoubleClick?.Invoke(this, e);
            }
        }

        private void BtnPrev_Click(object sender, EventArgs e)
        {
            // Does nothing on page 1, because PreviousPage checks the lower bound.
            PreviousPage();
        }

        private void BtnNext_Click(object sender, EventArgs e)
        {
            // Does nothing on the last page, because NextPage checks against _totalPages.
            NextPage();
        }

        private void CmbPageSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Converts the selected item, one of the strings "5", "10", "20" or "50" from the
            // designer data source, to an int.
            if (cmbPageSize.SelectedItem != null)
            {
                int newPageSize = Convert.ToInt32(cmbPageSize.SelectedItem);
                // Skipping equal sizes avoids a rebind when UpdatePagination re-selects the size
                // already in use.
                if (newPageSize != _pageSize)
                {
                    _pageSize = newPageSize;
                    // Returns to page 1 because the old page number means a different slice under
                    // the new size.
                    _currentPage = 1; // 重置到第一页
                    // Refreshes the page count, label, buttons and combo for the new size.
                    UpdatePagination();
                    // Fills the grid with the first page under the new size.
                    BindCurrentPageData();
                }
            }
        }

        #endregion 事件处理

        #region 分页相关方法

        /// <summary>
        /// Copies one page of _allData into a fresh DataTable and binds it. Column types come from
        /// the public properties of the page's first item, read via GetType().GetProperties(), and
        /// those PropertyInfo objects are then read from every item on the page. Items of another
        /// type therefore make GetValue throw, and nothing here catches it.
        /// </summary>
        private void BindCurrentPageData()
        {
            // An empty or null source returns at once and leaves the currently bound table in
            // place.
            if (_allData == null || _allData.Count == 0) return;

            // 获取当前页数据
            var currentPageData = _allData
                .Skip((_currentPage - 1) * _pageSize)
                .Take(_pageSize)
                .ToList();

            // The else branch binds null when the page slice comes out empty.
            if (currentPageData.Count > 0)
            {
                // 创建DataTable来绑定数据
                DataTable dataTable = new DataTable();

                // 获取第一个对象的属性作为列
                var firstItem = currentPageData[0];
                // Returns public properties only; the first item stands in for the whole page.
                var properties = firstItem.GetType().GetProperties();
                
                // 尝试加载配置，强制重新加载以确保获取最新的列配置
                if (!string.IsNullOrEmpty(_configFilePath))
                {
                    System.Diagnostics.Debug.WriteLine("尝试从配置文件加载列配置...");
                    // The file is reloaded on every bind, which rebuilds the grid's columns and
                    // also applies the file's other flags. The slice above was already taken with
                    // the size in effect before this load, so that size is kept.
                    int pageSize = _pageSize;
                    LoadConfigurationFromFile(); // 强制重新加载配置
                    PageSize = pageSize;
                }

                // Columns that already exist, whether restored from the file, built in the
                // designer or left by an earlier bind, limit the table to those names. Otherwise
                // the table gets every property.
                if (uiDataGridView1.Columns.Count > 0)
                {
                    System.Diagnostics.Debug.WriteLine($"使用配置的列，列数: {uiDataGridView1.Columns.Count}");
                    List<string> configuredColumns = new List<string>();
                    foreach (DataGridViewColumn col in uiDataGridView1.Columns)
                    {
                        // Restored columns carry a DataPropertyName; designer columns such as ID
                        // and NameColumn have none, so their Name is used.
                        if (!string.IsNullOrEmpty(col.DataPropertyName))
                        {
                            configuredColumns.Add(col.DataPropertyName);
                        }
                        else
                        {
                            configuredColumns.Add(col.Name);
                        }
                    }
                    
                    foreach (string colName in configuredColumns)
                    {
                        // The match is exact and case-sensitive.
                        var prop = properties.FirstOrDefault(p => p.Name == colName);
                        if (prop != null)
                        {
                            // Two grid columns that map to the same name make this Add throw a
                            // duplicate-name exception. DataTable columns reject Nullable<T>, so
                            // such a property gets a column of its underlying type.
                            dataTable.Columns.Add(colName, Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType);
                        }
                        else
                        {
                            // A column with no matching property becomes an object column that is
                            // filled with DBNull.
                            dataTable.Columns.Add(colName, typeof(object));
                        }
                    }
                    
                    foreach (var item in currentPageData)
                    {
                        var row = dataTable.NewRow();
                        foreach (string colName in configuredColumns)
                        {
                            // The property lookup is repeated for every cell of every item on the
                            // page.
                            var prop = properties.FirstOrDefault(p => p.Name == colName);
                            if (prop != null)
                            {
                                var value = prop.GetValue(item);
                                // Null property values are stored as DBNull, the DataTable's
                                // marker for an empty cell.
                                row[colName] = value ?? DBNull.Value;
                            }
                            else
                            {
                                row[colName] = DBNull.Value;
                            }
                        }
                        dataTable.Rows.Add(row);
                    }
                }
                else
                {
                    System.Diagnostics.Debug.WriteLine("没有配置的列，自动创建列...");
                    // 如果没有配置的列，创建所有属性作为列
                    foreach (var prop in properties)
                    {
                        // Without configured columns every property becomes a column, in the order
                        // GetProperties returns them.
                        dataTable.Columns.Add(prop.Name, Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType);
                    }

                    foreach (var item in currentPageData)
                    {
                        var row = dataTable.NewRow();
                        foreach (var prop in properties)
                        {
                            // Each cell comes from the matching property of the item, read through
                            // reflection.
                            var value = prop.GetValue(item);
                            row[prop.Name] = value ?? DBNull.Value;
                        }
                        dataTable.Rows.Add(row);
                    }
                }

                // A new table replaces the previous one on every page change; rows are never
                // edited in place.
                uiDataGridView1.DataSource = dataTable;
            }
            else
            {
                uiDataGridView1.DataSource = null;
            }
        }

        /// <summary>
        /// Derives page state from _totalRecords and _pageSize, syncs the controls with it and
        /// raises PaginationChanged on every call, including calls made from property setters.
        /// </summary>
        private void UpdatePagination()
        {
            // 计算总页数
            _totalPages = Math.Max(1, (_totalRecords + _pageSize - 1) / _pageSize);

            // 确保页码在有效范围内
            _currentPage = Math.Min(_currentPage, _totalPages);
            // Keeps the page at 1 or above even when _currentPage was 0 or negative.
            _currentPage = Math.Max(1, _currentPage);

            // 更新页码信息
            lblPageInfo.Text = $"第 {_currentPage} 页，共 {_totalPages} 页";

            // 更新按钮状态
            btnPrev.Enabled = _currentPage > 1;
            // With one page both buttons are disabled.
            btnNext.Enabled = _currentPage < _totalPages;

            // 更新页大小选择
            switch (_pageSize)
            {
                // The combo indexes follow the designer data source order: 5, 10, 20, 50.
                case 5:
                    cmbPageSize.SelectedIndex = 0;
                    break;

                case 10:
                    cmbPageSize.SelectedIndex = 1;
                    break;

                case 20:
                    cmbPageSize.SelectedIndex = 2;
                    break;

                case 50:
                    cmbPageSize.SelectedIndex = 3;
                    break;

                // Any other size shows "10" in the combo even though _pageSize keeps a different
                // value.
                default:
                    cmbPageSize.SelectedIndex = 1;
                    break;
            }

            // 触发分页变化事件
            PaginationChanged?.Invoke(this, new PaginationEventArgs
            {
                CurrentPage = _currentPage,
                TotalPages = _totalPages,
                TotalRecords = _totalRecords,
                PageSize = _pageSize
            });
        }

        private void UpdatePaginationVisibility()
        {
            // 有数据时才显示分页控件
            bool shouldShowPagination = _showPagination && _totalRecords > 0;
            paginationPanel.Visible = shouldShowPagination;
        }

        /// <summary>
        /// Does nothing on page 1 and then raises no event. The page is bound before
        /// UpdatePagination, so PaginationChanged fires after the new rows are shown.
        /// </summary>
        public void PreviousPage()
        {
            if (_currentPage > 1)
            {
                _currentPage--;
                BindCurrentPageData();
                UpdatePagination();
            }
        }

        public void NextPage()
        {
            // The upper bound is _totalPages, which for a DataTable source comes from the table's
            // rows.
            if (_currentPage < _totalPages)
            {
                _currentPage++;
                BindCurrentPageData();
                UpdatePagination();
            }
        }

        /// <summary>
        /// Out-of-range numbers are ignored without an error: with 3 pages, GoToPage(4) or
        /// GoToPage(0) changes nothing.
        /// </summary>
        public void GoToPage(int pageIndex)
        {
            if (pageIndex >= 1 && pageIndex <= _totalPages)
            {
                _currentPage = pageIndex;
                BindCurrentPageData();
                UpdatePagination();
            }
        }

        #endregion 分页方法

        #region JSON配置文件方法

        /// <summary>
        /// Overwrites the whole file with the current layout. Any failure, including a null path,
        /// is only written to the debug output.
        /// </summary>
        private void SaveConfigurationToFile()
        {
            try
            {
                // For grid\x.json this yields "grid", which is created relative to the working
                // directory. A bare file name yields an empty string, so no folder is created.
                string directoryPath = Path.GetDirectoryName(_configFilePath);
                if (!string.IsNullOrEmpty(directoryPath) && !Directory.Exists(directoryPath))
                {
                    Directory.CreateDirectory(directoryPath);
                }

                // The text comes from the same generator the public GenerateConfigurationJson
                // exposes.
                string jsonConfig = GenerateConfigurationJson();
                File.WriteAllText(_configFilePath, jsonConfig, Encoding.UTF8);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"保存配置失败: {ex.Message}");
            }
        }

        /// <summary>
        /// A missing file is logged and leaves the columns and settings unchanged. File.Exists
        /// returns false for a null path, so that case takes the same branch.
        /// </summary>
        private void LoadConfigurationFromFile()
        {
            try
            {
                if (File.Exists(_configFilePath))
                {
                    System.Diagnostics.Debug.WriteLine($"正在加载配置文件: {_configFilePath}");
                    string jsonConfig = File.ReadAllText(_configFilePath, Encoding.UTF8);
                    System.Diagnostics.Debug.WriteLine($"配置文件内容: {jsonConfig}");
                    // Parse and apply errors are caught inside LoadConfigurationFromJson.
                    LoadConfigurationFromJson(jsonConfig);
                }
                else
                {
                    System.Diagnostics.Debug.WriteLine($"配置文件不存在: {_configFilePath}");
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"加载配置文件失败: {ex.Message}");
            }
        }

        /// <summary>
        /// 保存当前配置到JSON文件
        /// 公共方法，允许手动触发配置保存
        /// </summary>
        public void SaveConfiguration()
        {
            // Public entry point for an explicit save; it writes the same JSON that the
            // width-change handler writes.
            SaveConfigurationToFile();
        }

        /// <summary>
        /// 从JSON文件加载配置
        /// 公共方法，允许手动触发配置加载
        /// </summary>
        public void LoadConfiguration()
        {
            // Public entry point for an explicit load; without a path it only logs that the file
            // does not exist.
            LoadConfigurationFromFile();
        }

        /// <summary>
        /// 获取或设置配置文件路径
        /// </summary>
        public string ConfigFilePath
        {
            get => _configFilePath;
            set
            {
                // Setting the path loads it at once. The Load handler later replaces it with the
                // Name-based path whenever Name is not empty.
                _configFilePath = value;
                LoadConfigurationFromFile();
            }
        }

        /// <summary>
        /// 强制更新配置文件路径为基于当前控件Name的路径
        /// </summary>
        public void UpdateConfigFilePath()
        {
            // An empty Name leaves the current path and columns untouched.
            if (!string.IsNullOrEmpty(this.Name))
            {
                string newConfigPath = Path.Combine("grid", $"{this.Name}.json");
                // Reloads only when the path actually changes, so repeated calls with the same
                // Name do not rebuild the columns.
                if (_configFilePath != newConfigPath)
                {
                    _configFilePath = newConfigPath;
                    System.Diagnostics.Debug.WriteLine($"更新配置文件路径: {_configFilePath}");
                    LoadConfigurationFromFile();
                }
            }
        }

        /// <summary>
        /// 强制重新加载配置文件
        /// </summary>
        public void ForceReloadConfiguration()
        {
            // Unlike the private loader, this skips the file lookup when no path is set.
            if (!string.IsNullOrEmpty(_configFilePath))
            {
                System.Diagnostics.Debug.WriteLine($"强制重新加载配置文件: {_configFilePath}");
                LoadConfigurationFromFile();
            }
            else
            {
                System.Diagnostics.Debug.WriteLine("配置文件路径为空，无法加载");
            }
        }

        /// <summary>
        /// 获取列配置信息（用于JSON序列化）
        /// </summary>
        public List<ColumnConfig> GetColumnConfigs()
        {
            // Captures each grid column's layout in display-ready form.
            var configs = new List<ColumnConfig>();

            foreach (DataGridViewColumn col in uiDataGridView1.Columns)
            {
                var config = new ColumnConfig
                {
                    DataPropertyName = string.IsNullOrEmpty(col.DataPropertyName) ? col.Name : col.DataPropertyName,
                    HeaderText = col.HeaderText,
                    Width = col.Width,
                    DisplayIndex = col.DisplayIndex,
                    Visible = col.Visible,
                    ReadOnly = col.ReadOnly,
                    AutoSizeMode = col.AutoSizeMode.ToString(),
                    Resizable = col.Resizable.ToString()
                };

                configs.Add(config);
            }

            return configs;
        }

        /// <summary>
        /// 生成JSON格式的配置字符串
        /// </summary>
        public string GenerateConfigurationJson()
        {
            // The runtime counters are written as a snapshot alongside the layout;
            // LoadConfigurationFromJson does not apply them.
            var config = new GridConfiguration
            {
                PageSize = this.PageSize,
                ShowPagination = this.ShowPagination,
                AutoCreateColumns = this.AutoCreateColumns,
                AllowUserToAddRows = this.AllowUserToAddRows,
                AllowUserToDeleteRows = this.AllowUserToDeleteRows,
                AllowUserToResizeRows = this.AllowUserToResizeRows,
                SelectionMode = this.SelectionMode.ToString(),
                Columns = this.GetColumnConfigs(),
                TotalRecords = this.TotalRecords,
                CurrentPage = this.CurrentPage,
                TotalPages = this.TotalPages
            };

            JsonSerializerSettings settings = new JsonSerializerSettings
            {
                Formatting = Formatting.Indented
            };

            return JsonConvert.SerializeObject(config, settings);
        }

        /// <summary>
        /// 从JSON字符串加载配置
        /// </summary>
        public void LoadConfigurationFromJson(string jsonConfig)
        {
            try
            {
                System.Diagnostics.Debug.WriteLine("开始解析JSON配置...");
                // Null or unparseable text either returns null or throws into the catch below;
                // both leave the grid as it was.
                var config = JsonConvert.DeserializeObject<GridConfiguration>(jsonConfig);
                
                if (config != null)
                {
                    System.Diagnostics.Debug.WriteLine($"成功解析配置，列数: {config.Columns?.Count ?? 0}");
                    
                    // Goes through the PageSize setter, so this runs UpdatePagination and raises
                    // PaginationChanged during the load.
                    this.PageSize = config.PageSize;
                    // Goes through the ShowPagination setter, which updates the panel's visibility
                    // at once.
                    this.ShowPagination = config.ShowPagination;
                    this.AutoCreateColumns = config.AutoCreateColumns;
                    this.AllowUserToAddRows = config.AllowUserToAddRows;
                    this.AllowUserToDeleteRows = config.AllowUserToDeleteRows;
                    this.AllowUserToResizeRows = config.AllowUserToResizeRows;

                    // 只要配置中有列信息，就完全恢复列配置
                    if (config.Columns != null && config.Columns.Count > 0)
                    {
                        System.Diagnostics.Debug.WriteLine("开始恢复列配置...");
                        var autoGenerate = this.uiDataGridView1.AutoGenerateColumns;
                        // Generation stays off while the saved columns replace the old ones, so the
                        // grid, still bound to the last table, adds none of its own beside them.
                        this.uiDataGridView1.AutoGenerateColumns = false;
                        // Passing false keeps the file from being overwritten with an empty layout
                        // while it is being read.
                        ClearColumns(false);

                        foreach (var colConfig in config.Columns)
                        {
                            System.Diagnostics.Debug.WriteLine($"恢复列: {colConfig.HeaderText}, 宽度: {colConfig.Width}");
                            // Every restored column is a text box column with no Name.
                            // BindCurrentPageData then maps it through DataPropertyName.
                            var column = new DataGridViewTextBoxColumn
                            {
                                DataPropertyName = colConfig.DataPropertyName,
                                HeaderText = colConfig.HeaderText,
                                Width = colConfig.Width,  // 完全恢复保存的宽度
                                DisplayIndex = colConfig.DisplayIndex,
                                Visible = colConfig.Visible,
                                ReadOnly = colConfig.ReadOnly,
                                AutoSizeMode = ParseAutoSizeMode(colConfig.AutoSizeMode),
                                Resizable = ParseResizable(colConfig.Resizable)
                            };
                            this.uiDataGridView1.Columns.Add(column);
                        }
                        this.uiDataGridView1.AutoGenerateColumns = autoGenerate;
                        System.Diagnostics.Debug.WriteLine($"列配置恢复完成，当前列数: {this.uiDataGridView1.Columns.Count}");
                    }
                    else
                    {
                        System.Diagnostics.Debug.WriteLine("配置中没有列信息");
                    }
                }
                else
                {
                    System.Diagnostics.Debug.WriteLine("JSON配置解析失败，返回null");
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine($"加载配置失败: {ex.Message}");
                System.Diagnostics.Debug.WriteLine($"异常堆栈: {ex.StackTrace}");
            }
        }


        /// <summary>
        /// Null, empty or unknown text falls back to None, which is also what AddColumn and
        /// CreateColumnsFromDataSource use.
        /// </summary>
        private DataGridViewAutoSizeColumnMode ParseAutoSizeMode(string modeString)
        {
            if (Enum.TryParse(modeString, out DataGridViewAutoSizeColumnMode mode))
            {
                return mode;
            }
            return DataGridViewAutoSizeColumnMode.None;
        }

        private DataGridViewTriState ParseResizable(string resizableString)
        {
            if (Enum.TryParse(resizableString, out DataGridViewTriState resizable))
            {
                return resizable;
            }
            // Unknown text leaves the column resizable.
            return DataGridViewTriState.True;
        }

        #endregion JSON配置方法

        #region 数据操作方法

        /// <summary>
        /// Returns the source object behind the selected row rather than its DataRow. Both branches
        /// compute the same source index.
        /// </summary>
        public object GetSelectedRowData()
        {
            if (uiDataGridView1.SelectedRows.Count > 0)
            {
                int rowIndex = uiDataGridView1.SelectedRows[0].Index;
                var dataTable = uiDataGridView1.DataSource as DataTable;
                if (dataTable != null)
                {
                    if (rowIndex >= 0 && rowIndex < dataTable.Rows.Count)
                    {
                        var row = dataTable.Rows[rowIndex];
                        // Example: page 3 at size 10 with grid row 2 selected maps to
                        // _allData[22].
                        int originalIndex = (_currentPage - 1) * _pageSize + rowIndex;
                        if (originalIndex >= 0 && originalIndex < _allData.Count)
                        {
                            return _allData[originalIndex];
                        }
                    }
                }
                else
                {
                    // When the grid is not bound to a DataTable, the same offset is still applied
                    // to _allData.
                    int originalIndex = (_currentPage - 1) * _pageSize + rowIndex;
                    if (originalIndex >= 0 && originalIndex < _allData.Count)
                    {
                        return _allData[originalIndex];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// rowIndex is relative to the current page, and columnName is a DataTable column name,
        /// i.e. a property name. An empty cell returns DBNull.Value; a bad row or unknown column
        /// returns null.
        /// </summary>
        public object GetCellValue(int rowIndex, string columnName)
        {
            var dataTable = uiDataGridView1.DataSource as DataTable;
            if (dataTable != null)
            {
                if (rowIndex >= 0 && rowIndex < dataTable.Rows.Count)
                {
                    if (dataTable.Columns.Contains(columnName))
                    {
                        return dataTable.Rows[rowIndex][columnName];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Like GetSelectedRowData, but returns null unless the grid is bound to a DataTable.
        /// </summary>
        public object GetSelectedRowDataFromTable()
        {
            if (uiDataGridView1.SelectedRows.Count > 0)
            {
                int rowIndex = uiDataGridView1.SelectedRows[0].Index;
                var dataTable = uiDataGridView1.DataSource as DataTable;
                if (dataTable != null)
                {
                    if (rowIndex >= 0 && rowIndex < dataTable.Rows.Count)
                    {
                        int originalIndex = (_currentPage - 1) * _pageSize + rowIndex;
                        if (originalIndex >= 0 && originalIndex < _allData.Count)
                        {
                            return _allData[originalIndex];
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the DataRow itself when a table is bound. The list branch applies when the grid
        /// holds a List&lt;object&gt; directly, as after CreateColumnsFromDataSource, and adds no
        /// page offset.
        /// </summary>
        public object GetSelectedRowDataFromDataSource()
        {
            if (uiDataGridView1.SelectedRows.Count > 0)
            {
                int rowIndex = uiDataGridView1.SelectedRows[0].Index;
                var dataTable = uiDataGridView1.DataSource as DataTable;
                if (dataTable != null)
                {
                    if (rowIndex >= 0 && rowIndex < dataTable.Rows.Count)
                    {
                        return dataTable.Rows[rowIndex];
                    }
                }
                else
                {
                    var listData = uiDataGridView1.DataSource as List<object>;
                    if (listData != null)
                    {
                        // The whole list is bound, so the grid row is the list index.
                        int originalIndex = rowIndex;
                        if (originalIndex >= 0 && originalIndex < listData.Count)
                        {
                            return listData[originalIndex];
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Maps a page-relative row number to its source object, e.g. row 0 on page 2 at size 20
        /// gives _allData[20]; negative or out-of-page numbers give null.
        /// </summary>
        public object GetRowDataByIndex(int rowIndex)
        {
            if (rowIndex >= 0)
            {
                var dataTable = uiDataGridView1.DataSource as DataTable;
                if (dataTable != null)
                {
                    if (rowIndex < dataTable.Rows.Count)
                    {
                        int originalIndex = (_currentPage - 1) * _pageSize + rowIndex;
                        if (originalIndex >= 0 && originalIndex < _allData.Count)
                        {
                            return _allData[originalIndex];
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Page-relative index of the selected row, or -1 when no row is selected.
        /// </summary>
        public int GetSelectedRowIndex()
        {
            if (uiDataGridView1.SelectedRows.Count > 0)
            {
                return uiDataGridView1.SelectedRows[0].Index;
            }
            return -1;
        }

        #endregion 数据操作方法
        #region 数据和列管理

        public void Clear()
        {
            // Empties the caller's own list, because _allData holds a reference to it.
            _allData.Clear();
            uiDataGridView1.DataSource = null;
            _currentPage = 1;
            // UpdatePagination below raises this zero to 1.
            _totalPages = 0;
            _totalRecords = 0;
            UpdatePagination();
            UpdatePaginationVisibility();
        }

        /// <summary>
        /// Rebuilds the current page, which also reloads the file, then resyncs the controls. This
        /// method hides Control.Refresh, so a call through a Control-typed reference runs the base
        /// repaint instead.
        /// </summary>
        public void Refresh()
        {
            BindCurrentPageData();
            UpdatePagination();
        }

        /// <summary>
        /// displayIndex is one-based here: 1 becomes DisplayIndex 0. The column gets no Name, so
        /// BindCurrentPageData maps it by DataPropertyName.
        /// </summary>
        public void AddColumn(string dataPropertyName, string headerText, int width, int displayIndex)
        {
            var column = new DataGridViewTextBoxColumn
            {
                DataPropertyName = dataPropertyName,
                HeaderText = headerText,
                Width = width,
                DisplayIndex = displayIndex - 1,
                AutoSizeMode = DataGridViewAutoSizeColumnMode.None,
                Resizable = DataGridViewTriState.True
            };

            this.uiDataGridView1.Columns.Add(column);
        }

        public void ClearColumns(bool autoSave = false)
        {
            this.uiDataGridView1.Columns.Clear();

            // With true, the now empty column list is written out, and later loads then keep
            // whatever columns the grid has.
            if (autoSave)
            {
                SaveConfigurationToFile();
            }
        }

        /// <summary>
        /// Builds one 100-pixel column per property of the first item and binds the whole list
        /// directly, bypassing paging: _allData and the counters are not changed. A non-list source
        /// or an empty list still clears the columns but binds nothing.
        /// </summary>
        public void CreateColumnsFromDataSource(object dataSource)
        {
            if (dataSource == null) return;

            ClearColumns(false);

            if (dataSource is List<object> listData && listData.Count > 0)
            {
                var firstItem = listData[0];
                var properties = firstItem.GetType().GetProperties();

                foreach (var prop in properties)
                {
                    var column = new DataGridViewTextBoxColumn
                    {
                        DataPropertyName = prop.Name,
                        HeaderText = prop.Name,
                        Width = 100,
                        AutoSizeMode = DataGridViewAutoSizeColumnMode.None,
                        Resizable = DataGridViewTriState.True
                    };

                    this.uiDataGridView1.Columns.Add(column);
                }

                var autoGenerate = this.uiDataGridView1.AutoGenerateColumns;
                // Turning generation off for the bind keeps the grid from adding its own columns
                // beside the ones just built; the flag is put back afterwards.
                this.uiDataGridView1.AutoGenerateColumns = false;
                this.uiDataGridView1.DataSource = dataSource;
                this.uiDataGridView1.AutoGenerateColumns = autoGenerate;
            }
        }

        public void BindData(object dataSource)
        {
            // While AutoCreateColumns is true the columns are created from the data, which is
            // bound whole.
            if (AutoCreateColumns)
            {
                CreateColumnsFromDataSource(dataSource);
            }
            else
            {
                if (dataSource is List<object> listData)
                {
                    // Pages the list as the DataSource setter does.
                    DataSource = listData;
                }
                else
                {
                    // Any non-list source binds an empty table in place of the value passed in.
                    this.uiDataGridView1.DataSource = new DataTable();
                }
            }
        }

        #endregion 数据和列管理
    }
}
