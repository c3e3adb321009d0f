/*
 * Plain data holders for a grid. One class carries page-change event arguments, one holds a single
 * column's settings, and one holds the whole grid's settings with its column list. None of them
 * has logic, so each value is only what a caller assigns.
 */
using System;
using System.Collections.Generic;

namespace WeightDetection
{
    /// <summary>
    /// fzGrid 分页变化事件参数
    /// </summary>
    public class PaginationEventArgs : EventArgs
    {
        public int CurrentPage { get; set; }
        public int TotalPages { get; set; }
        public int TotalRecords { get; set; }
        public int PageSize { get; set; }
    }

    /// <summary>
    /// fzGrid 列配置（保存到 grid\名称.json）
    /// </summary>
    public class ColumnConfig
    {
        public string DataPropertyName { get; set; }
        public string HeaderText { get; set; }
        public int Width { get; set; }
        public int DisplayIndex { get; set; }
        public bool Visible { get; set; }
        public bool ReadOnly { get; set; }
        /// <summary>
        /// AutoSizeMode and Resizable are kept as strings, not as the grid's enum types, so any
        /// converting back is left to the code that applies them.
        /// </summary>
        public string AutoSizeMode { get; set; }
        public string Resizable { get; set; }
    }

    /// <summary>
    /// fzGrid 表格配置
    /// </summary>
    public class GridConfiguration
    {
        public int PageSize { get; set; }
        public bool ShowPagination { get; set; }
        public bool AutoCreateColumns { get; set; }
        public bool AllowUserToAddRows { get; set; }
        public bool AllowUserToDeleteRows { get; set; }
        public bool AllowUserToResizeRows { get; set; }
        public string SelectionMode { get; set; }
        /// <summary>
        /// The list starts null: no empty list is created here, so callers must set it before
        /// adding columns.
        /// </summary>
        public List<ColumnConfig> Columns { get; set; }
        /// <summary>
        /// Paging counts sit beside the layout settings in the same object.
        /// </summary>
        public int TotalRecords { get; set; }
        public int CurrentPage { get; set; }
        public int TotalPages { get; set; }
    }
}
