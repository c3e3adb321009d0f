/*
 * Carries the row, row index and column index of a double-click on a DataGridView row, all set
 * once in the constructor and read-only to handlers.
 */
using System;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 双击事件参数
    /// </summary>
    public class DataGridViewRowDoubleClickEventArgs : EventArgs
    {
        public DataGridViewRow Row { get; private set; }
        public int RowIndex { get; private set; }
        public int ColumnIndex { get; private set; }

        public DataGridViewRowDoubleClickEventArgs(DataGridViewRow row, int rowIndex, int columnIndex)
        {
            Row = row;
            RowIndex = rowIndex;
            ColumnIndex = columnIndex;
        }
    }
}
