/*
 * Exercises the report window, the shelf binding window in its three modes, and the fzGrid pager
 * against the MES test server. Report tests work through FDataGridView's rows and query controls
 * and check which dialog a row opens. Shelf tests type into text boxes and fire their KeyDown
 * handlers, then wait for grid rows and messages that arrive after server calls.
 * ConfirmAfterReload reorders a list while a confirm dialog is open, to check that the row acted
 * on is the one that was clicked. The fzGrid tests cover paging, saved layouts, and binding lists
 * and tables.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace WeightDetection.Tests
{
    public class ReportAndShelfTests
    {
        private static frmReport OpenReport()
        {
            MesServer.Start();
            var frm = new frmReport("2002");
            frm.Show();
            return frm;
        }

        private static int RowOf(FDataGridView grid, string idPrefix) =>
            Enumerable.Range(0, grid.uiDataGridView1.Rows.Count).First(i => grid.GetRowData(i)["id"].ToString().StartsWith(idPrefix));

        [Fact]
        public void ReportLoadsColumnsAndRowsAndSearchNarrows()
        {
            using (var frm = OpenReport())
            {
                var grid = Ui.Get<FDataGridView>(frm, "fDataGridView1");
                Assert.Contains(grid.uiDataGridView1.Columns.Cast<DataGridViewColumn>(), c => c.HeaderText == "工单号");
                // The seed gives the report four rows.
                Assert.Equal(4, grid.uiDataGridView1.Rows.Count);
                // Typing "WO-C" into the query control keyed com_1 and searching must keep only
                // the two bills whose codes start that way.
                Ui.Get<Dictionary<string, Control>>(grid, "_queryControls")["com_1"].Text = "WO-C";
                Ui.Get<Button>(grid, "butSearch").PerformClick();
                Assert.Equal(new[] { "WO-C001", "WO-C002" }, grid.GetAllRowsData().Select(r => r["billcode"].ToString()));
            }
        }

        [Fact]
        public void SingleDateConditionFiltersTheSearch()
        {
            using (var frm = OpenReport())
            {
                var grid = Ui.Get<FDataGridView>(frm, "fDataGridView1");
                // The condition is a label, an SQL template with '?', and a control kind,
                // separated by '|' and ended by ';'. The date control starts at today, so its
                // query value is the template with '?' replaced by today's yyyy-MM-dd.
                grid.InitializeQueryConditions("业务日期:|billdate = '?'|date1;");
                Assert.Contains($"billdate = '{DateTime.Now:yyyy-MM-dd}'", grid.GetAllQueryValues().Values);
            }
        }

        [Fact]
        public void RowOpensCuttingOrInspectionDialog()
        {
            using (var frm = OpenReport())
            {
                var grid = Ui.Get<FDataGridView>(frm, "fDataGridView1");
                // Double-clicking a row whose id begins with "cut" must open frmCutWin as a modal
                // dialog, and Ui.Modal hands that dialog back.
                var cut = Ui.Modal(() => Ui.Call(grid, "UiDataGridView1_CellDoubleClick", grid.uiDataGridView1, new DataGridViewCellEventArgs(0, RowOf(grid, "cut"))));
                Assert.IsType<frmCutWin>(cut);
                // the button opens the selected row, not the first one
                grid.uiDataGridView1.CurrentCell = grid.uiDataGridView1.Rows[RowOf(grid, "check")].Cells[0];
                var check = Ui.Modal(() => Ui.Call(frm, "btnCheck_Click", frm, EventArgs.Empty));
                Assert.IsType<frmMain>(check);
            }
        }

        [Fact]
        public void SortedGridOpensTheSelectedRow()
        {
            using (var frm = OpenReport())
            {
                var view = Ui.Get<FDataGridView>(frm, "fDataGridView1").uiDataGridView1;
                // After a descending sort, a row's display position no longer matches its place in
                // the data, yet the check opened for the WO-Q001 row must still be WO-Q001.
                view.Sort(view.Columns.Cast<DataGridViewColumn>().First(c => c.HeaderText == "工单号"), System.ComponentModel.ListSortDirection.Descending);
                var row = view.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => "WO-Q001".Equals(c.Value)));
                view.CurrentCell = row.Cells[0];
                var check = Ui.Modal(() => Ui.Call(frm, "btnCheck_Click", frm, EventArgs.Empty));
                Assert.Equal("WO-Q001", Ui.Get<Control>(check, "txtJobId").Text);
            }
        }

        private static frmBindShelf OpenShelf(string mode)
        {
            MesServer.Start();
            var frm = new frmBindShelf(mode);
            frm.Show();
            return frm;
        }

        private static void Enter(frmBindShelf frm, string box, string text)
        {
            Ui.Get<TextBox>(frm, box).Text = text;
            // Sends Return to the box's own KeyDown handler, as a scanner ending its input with
            // Enter would.
            Ui.Call(frm, box + "_KeyDown", frm, new KeyEventArgs(Keys.Return));
        }

        [Fact]
        public void BindRefusesEmptyShelfThenBindsAndCompletes()
        {
            using (var frm = OpenShelf("bangdin"))
            {
                var line = Ui.Get<ComboBox>(frm, "cboProductLine");
                // Product lines fill in after the window shows, so the test waits until "产线1" is
                // selected.
                Assert.True(Ui.WaitFor(() => line.SelectedItem?.ToString() == "产线1"));
                // With no shelf number, completing must be refused, but the box scanned before
                // stays in the pending list.
                Ui.Get<TextBox>(frm, "txtShelfNo").Clear();
                Enter(frm, "txtBoxBarcode", "BOX-001");
                Ui.Messages.Clear();
                Ui.Call(frm, "btnCompleteBind_Click", frm, EventArgs.Empty);
                Assert.Contains("请输入料架号", Ui.Messages);

                Ui.Get<TextBox>(frm, "txtShelfNo").Text = "SH-01";
                Enter(frm, "txtBoxBarcode", "BOX-002");
                Ui.Call(frm, "btnCompleteBind_Click", frm, EventArgs.Empty);
                var list = Ui.Get<DataGridView>(frm, "dgvBindList");
                Assert.True(Ui.WaitFor(() => list.Rows.Cast<DataGridViewRow>().Any(r => (string)r.Cells[1].Value == "SH-01")));
                // Two boxes: BOX-001, scanned while the shelf number was empty, was kept, and
                // BOX-002 was added.
                Assert.Contains("绑定成功！料架: SH-01，共 2 盒", Ui.Messages);

                int row = list.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[1].Value == "SH-01").Index;
                // Clicking column 0 of the new row and answering Yes completes the bind and
                // removes the row from the list.
                Ui.Modal(() => Ui.Call(frm, "dgvBindList_CellContentClick", list, new DataGridViewCellEventArgs(0, row)), DialogResult.Yes);
                Assert.True(Ui.WaitFor(() => Ui.Messages.Contains("已完成绑定")));
                Assert.DoesNotContain(list.Rows.Cast<DataGridViewRow>(), r => (string)r.Cells[1].Value == "SH-01");
            }
        }

        [Fact]
        public void ReturnRefusesMissingQuantityThenReturns()
        {
            using (var frm = OpenShelf("tuiliao"))
            {
                Assert.True(Ui.WaitFor(() => Ui.Get<ComboBox>(frm, "cboReturnProductLine").SelectedItem != null));
                Ui.Get<TextBox>(frm, "txtReturnShelfNo").Text = "SH-02";
                Ui.Messages.Clear();
                Enter(frm, "txtReturnBoxBarcode", "BOX-101");
                // A scan without a return quantity is refused.
                Assert.Contains("请先输入退回数量，再扫描", Ui.Messages);

                Ui.Get<TextBox>(frm, "txtReturnQty").Text = "2.5";
                Enter(frm, "txtReturnBoxBarcode", "BOX-101");
                Ui.Call(frm, "btnCompleteReturn_Click", frm, EventArgs.Empty);
                var list = Ui.Get<DataGridView>(frm, "dgvBindList2");
                Assert.True(Ui.WaitFor(() => list.Rows.Cast<DataGridViewRow>().Any(r => (string)r.Cells[1].Value == "SH-02")));
                // One box: the refused scan was not kept.
                Assert.Contains("退回成功！料架: SH-02，共 1 盒", Ui.Messages);
            }
        }

        [Fact]
        public void BackflushPostsScanUnderTaskNumber()
        {
            using (var frm = OpenShelf("task"))
            {
                var taskNo = Ui.Get<TextBox>(frm, "txtTaskNo");
                // Opening in task mode fills in a task number of "TK" plus today's yyMMdd.
                Assert.True(Ui.WaitFor(() => taskNo.Text.StartsWith("TK" + DateTime.Now.ToString("yyMMdd"))));
                string first = taskNo.Text;
                Enter(frm, "txtScanBarcode", "MAT-900");
                Assert.True(Ui.WaitFor(() => Ui.Messages.Contains("回冲成功！任务号: " + first + "，物料: MAT-900")));
                var tasks = Ui.Get<DataGridView>(frm, "dgvTaskList");
                // Cells 1 and 3 of the task list hold the task number and the material.
                Assert.True(Ui.WaitFor(() => tasks.Rows.Cast<DataGridViewRow>().Any(r => (string)r.Cells[1].Value == first && (string)r.Cells[3].Value == "MAT-900")));
                // After a successful scan, the form moves on to a new task number.
                Assert.True(Ui.WaitFor(() => taskNo.Text != first));
            }
        }

        /// <summary>
        /// Clicks the row keyed keys[1] in column col; while the confirm dialog is up, the row keyed keys[0] is
        /// finished on the server by finishFirst and the lists reload, so the rows move up. Then the chosen row
        /// must be the one gone after the answer Yes, and the row keyed keys[2] must stay.
        /// </summary>
        private static void ConfirmAfterReload(frmBindShelf frm, string grid, int col, string[] keys, Func<DataGridViewRow, string> finishFirst, string tip)
        {
            var list = Ui.Get<DataGridView>(frm, grid);
            // Rows are looked up by the key in column 1 rather than by index, because indices
            // shift when the list reloads. The lookup gives null once the key is gone.
            Func<string, DataGridViewRow> rowOf = k => list.Rows.Cast<DataGridViewRow>().FirstOrDefault(r => (string)r.Cells[1].Value == k);
            Assert.True(Ui.WaitFor(() => keys.All(k => rowOf(k) != null)));
            Ui.Messages.Clear();
            // The click carries keys[1]'s row index from before the reload. Yes is the answer to
            // the confirm dialog that the click opens.
            Ui.Modal(() => Ui.Call(frm, grid + "_CellContentClick", list, new DataGridViewCellEventArgs(col, rowOf(keys[1]).Index)), DialogResult.Yes, () =>
            {
                // Finishes keys[0] directly on the server, then runs the refresh timer's tick so
                // the list reloads while the dialog is still open.
                using (var web = new System.Net.WebClient()) web.DownloadString(MesServer.Start() + finishFirst(rowOf(keys[0])));
                Ui.Call(frm, "RefreshTimer_Tick", frm, EventArgs.Empty);
                // With A, B and C in adjacent rows 0–2 and B clicked at row 1, removing A puts C
                // at row 1. The checks after the dialog still require B to be gone and C to
                // remain.
                Assert.True(Ui.WaitFor(() => rowOf(keys[0]) == null && rowOf(keys[2]) != null));
            });
            Assert.True(Ui.WaitFor(() => Ui.Messages.Contains(tip)));
            Assert.Null(rowOf(keys[1]));
            Assert.NotNull(rowOf(keys[2]));
        }

        [Fact]
        public void ConfirmAfterReloadFinishesTheChosenRow()
        {
            // A tag down to milliseconds makes the shelf and task numbers unique per run, so data
            // left on the server by earlier runs doesn't match.
            string url = MesServer.Start(), tag = DateTime.Now.ToString("HHmmssfff");
            var shelves = new[] { "A", "B", "C" }.Select(x => "R" + tag + x).ToArray();
            var tasks = new[] { "A", "B", "C" }.Select(x => "TK" + tag + x).ToArray();
            using (var web = new System.Net.WebClient())
                for (int i = 0; i < 3; i++)
                {
                    // Each key gets a bind, a return and a task through the server's form
                    // endpoints, so all three lists show it.
                    web.UploadValues(url + "/mes/saveBind", new System.Collections.Specialized.NameValueCollection { { "shelfNo", shelves[i] }, { "boxList", "B1" }, { "productLine", "产线1" } });
                    web.UploadValues(url + "/mes/saveReturn", new System.Collections.Specialized.NameValueCollection { { "returnNo", shelves[i] }, { "boxList", "B1" }, { "oncountList", "1" }, { "productLine", "产线1" } });
                    web.UploadValues(url + "/mes/saveTask", new System.Collections.Specialized.NameValueCollection { { "taskNo", tasks[i] }, { "material", "M1" }, { "productLine", "产线1" } });
                }
            using (var frm = OpenShelf("task"))
            {
                // The same shelf keys serve both the bind list and the return list, and
                // finishFirst ignores the row it is given here.
                ConfirmAfterReload(frm, "dgvBindList", 0, shelves, r => "/mes/completeBind?bagnumber=" + shelves[0], "已完成绑定");
                ConfirmAfterReload(frm, "dgvBindList2", 0, shelves, r => "/mes/completeReturn?returnNo=" + shelves[0], "已完成退回");
                // taskIdMap maps a task list row index to the server's task id. The delete call
                // needs that id, so finishFirst looks it up and keeps it in firstId.
                Func<DataGridViewRow, int> idOf = r => Ui.Get<Dictionary<int, int>>(frm, "taskIdMap")[r.Index];
                int firstId = 0;
                ConfirmAfterReload(frm, "dgvTaskList", 5, tasks, r => "/mes/deleteTask?id=" + (firstId = idOf(r)), "已删除");
                // the id map still gives the remaining task its own id
                var rest = Ui.Get<DataGridView>(frm, "dgvTaskList").Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[1].Value == tasks[2]);
                // Tasks A, B and C were saved in that order, so C's id is expected to be A's plus
                // two. After the rows move, the map must give C's new row C's own id.
                Assert.Equal(firstId + 2, idOf(rest));
            }
        }

        // frmCut's bill list, searched for the bills that wait for the check
        private static frmCut SearchBills()
        {
            MesServer.Start();
            PublicClass.getDataEntity();
            var frm = new frmCut("管理员", "admin");
            frm.Show();
            Ui.Get<Sunny.UI.UISwitch>(frm, "uiReview").Active = true;
            Ui.Get<Button>(frm, "btnSearch").PerformClick();
            return frm;
        }

        [Fact]
        public void FzGridPagesTheBillList()
        {
            using (var frm = SearchBills())
            {
                var grid = Ui.Get<fzGrid>(frm, "gridBill");
                var bills = Ui.Get<List<PublicClass.BillData>>(frm, "_billList");
                Assert.True(bills.Count > 1);
                Assert.Equal(bills.Count, grid.TotalRecords);
                // For example, 5 bills with a page size of 4 give pages 1 and 2, and page 2 shows
                // only the last bill, at row 0.
                grid.PageSize = bills.Count - 1;
                Assert.Equal((1, 2), (grid.CurrentPage, grid.TotalPages));
                Ui.Get<Button>(grid, "btnNext").PerformClick();
                Assert.Equal(2, grid.CurrentPage);
                Assert.Equal(bills.Last().billcode, grid.GetCellValue(0, "billcode"));
            }
        }

        [Fact]
        public void FzGridKeepsThePageSizeAndColumnsWhileItsLayoutIsSaved()
        {
            using (var frm = SearchBills())
            {
                var grid = Ui.Get<fzGrid>(frm, "gridBill");
                var view = Ui.Get<Sunny.UI.UIDataGridView>(grid, "uiDataGridView1");
                System.IO.Directory.CreateDirectory("grid");
                try
                {
                    // a widened column writes the layout with every column; the next search binds under it
                    view.Columns[0].Width += 50;
                    var shown = (view.Columns.Count, view.Columns[0].Width);
                    Ui.Messages.Clear();
                    Ui.Get<Button>(frm, "btnSearch").PerformClick();
                    // No message box may appear while the layout is saved and the search rebinds.
                    Assert.Empty(Ui.Messages);
                    Assert.Equal(shown, (view.Columns.Count, view.Columns[0].Width));
                    // a saved layout with no columns, as ClearColumns(true) writes
                    System.IO.File.WriteAllText(grid.ConfigFilePath, "{ \"PageSize\": 10, \"ShowPagination\": true }");
                    Ui.Get<ComboBox>(grid, "cmbPageSize").SelectedIndex = 0;
                    // Choosing the first page size option must give 5, even though the saved
                    // layout says 10 and lists no columns.
                    Assert.Equal(5, grid.PageSize);
                }
                finally
                {
                    // Deleted in finally so that no later test loads this layout.
                    System.IO.File.Delete(grid.ConfigFilePath);
                }
            }
        }

        public class Item
        {
            public string code { get; set; }
            /// <summary>
            /// Nullable so that half the items carry no number.
            /// </summary>
            public int? qty { get; set; }
        }

        [Fact]
        public void FzGridBindsListsAndTables()
        {
            // Twelve items: the even ones have qty equal to their number, and the odd ones have
            // null.
            var items = Enumerable.Range(1, 12).Select(i => (object)new Item { code = "I" + i, qty = i % 2 == 0 ? i : (int?)null }).ToList();
            using (var form = new Form())
            {
                var grid = new fzGrid { AllowUserToAddRows = false };
                form.Controls.Add(grid);
                form.Show();
                var view = Ui.Get<Sunny.UI.UIDataGridView>(grid, "uiDataGridView1");
                // optional numbers, under configured columns and under columns made from the properties
                grid.AddColumn("qty", "数量", 80, 1);
                grid.DataSource = items;
                // Row 1 is I2, whose qty is 2.
                Assert.Equal(2, grid.GetCellValue(1, "qty"));
                grid.ClearColumns();
                grid.DataSource = items;
                // Bound under columns made from the properties, the twelve items show 10 rows, the
                // first page.
                Assert.Equal(10, view.Rows.Count);
                // the whole list bound while on page 2: the grid row is the list index
                grid.NextPage();
                grid.CreateColumnsFromDataSource(items);
                view.Rows[0].Selected = true;
                Assert.Same(items[0], grid.GetSelectedRowDataFromDataSource());
                // a table after a list: neither the selection nor paging reach the list's items
                var table = new System.Data.DataTable();
                table.Columns.Add("code");
                for (int i = 0; i < 15; i++) table.Rows.Add("T" + i);
                grid.DataSource = table;
                view.Rows[0].Selected = true;
                Assert.Null(grid.GetSelectedRowData());
                grid.NextPage();
                // NextPage leaves the table bound.
                Assert.Same(table, grid.DataSource);
                // an empty list clears the rows
                grid.DataSource = items;
                grid.DataSource = new List<object>();
                Assert.Equal(0, view.Rows.Count);
                // with AutoCreateColumns, BindData shows the list
                grid.BindData(items);
                // All twelve items show, not just one page.
                Assert.Equal(12, view.Rows.Count);
            }
        }
    }
}
