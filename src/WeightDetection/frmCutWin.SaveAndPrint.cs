/*
 * Saves the scanned fabric against the selected part and the loaded work order. Form data is built
 * on the UI thread, posted on a background task, and the result is handled back on the UI thread.
 * Other handlers here open the print, settings and template dialogs. In the remark box, Enter
 * stores the scan and then starts the axis 1 parse.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Forms;
using Sunny.UI;

namespace WeightDetection
{
    public partial class frmCutWin : UIForm
    {
        /// <summary>
        /// Checks run in order: a selected part, then loaded bill data, then a non-empty cut
        /// number. The first failed check shows a dialog and stops.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (lastClickCard == null)
            {
                Sunny.UI.FormEx.ShowErrorDialog2(this, "请先选择零件！");
                return;
            }

            if (lastBillData == null)
            {
                Sunny.UI.FormEx.ShowErrorDialog2(this, "请先加载工单信息！");
                return;
            }

            string cutNo = lblSpec.Text; // 切割号
            if (string.IsNullOrEmpty(cutNo))
            {
                Sunny.UI.FormEx.ShowErrorDialog2(this, "获取切割号失败！");
                return;
            }

            string itemName = txtItemName.Text ?? ""; // 产品名称
            string batch = txtBatch.Text ?? "";       // 缸号
            string checkId = txtCheckId.Text ?? "";   // 检验ID（加工要求）
            string remark = txtRemark.Text ?? "";     // 操作员
            string viewCount = txtViewCount.Text ?? "0"; // 码数
            // For example, billcode "B100" and checkId "C7" give "B100-C7". An empty checkId gives
            // "B100-".
            string billCode = lastBillData.billcode+ "-" + checkId;

            // pibusn joins the fields with "|". For itemName "X", viewCount "12", batch "A1" and
            // checkId "C7" it becomes " | |X|12|A1|C7", where the first two slots are a space and
            // an empty string.
            var sendData = new System.Collections.Specialized.NameValueCollection
            {
                ["ProcessType"] = "切割",
                ["billStatusId"] = lastBillData.billid.ToString(),
                ["billDetailId"] = lastClickCard.Data.billdetailid.ToString(),
                ["billCode"] = billCode,
                ["pibusn"] = $" | |{itemName}|{viewCount}|{batch}|{checkId}",
                ["itembarcode"] = lastBillData.dyeitemspec,
                ["item1"] = itemName,
                ["item2"] = batch,
                ["item3"] = cutNo,      // 任务单号
                ["viewCount"] = viewCount,
                ["remark"] = remark,
                ["terminalId"] = PublicClass.dataEntity.MachineName,
                ["usercode"] = UserCode
            };

            // The server call runs off the UI thread, and both the result and any exception are
            // marshalled back through SafeInvoke.
            Task.Run(() =>
            {
                try
                {
                    var result = PublicClass.SaveBillStatus(sendData);
                    SafeInvoke(() => HandleSaveResult(result));
                }
                catch (Exception ex)
                {
                    SafeInvoke(() => Sunny.UI.FormEx.ShowErrorDialog2(this, "保存失败：" + ex.Message));
                }
            });
        }

        private void HandleSaveResult(dynamic result)
        {
            if (result == null)
            {
                SafeInvoke(() => Sunny.UI.FormEx.ShowErrorDialog2(this, "保存失败，详细原因请查看日志"));
                return;
            }
            // A non-zero code that carries the already-scanned message is not an error. After an
            // info tip, it goes on to the success tip, the refresh and the form clearing, like a
            // normal save.
            if (result.code != "0")
            {
                if (!"已经扫描过了!请换下一单重新扫描".Equals(result.msg))
                {
                    SafeInvoke(() => Sunny.UI.FormEx.ShowErrorDialog2(this, string.Format("保存失败，{0}", result.msg)));
                    return;
                }

                Sunny.UI.FormEx.ShowInfoTip(this, "已经存在，不需要再次保存");
            }

            Sunny.UI.FormEx.ShowSuccessTip(this, "保存成功！");
            // 刷新打印列表并清空表单
            getFabricList();
            clearForm();
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            frmMain.PrintSelectedRow(this, dgvPrintedList);
        }

        private void btSettings_Click(object sender, EventArgs e)
        {
            new frmSettings().ShowDialog();
        }

        private void uiSymbolButton4_Click(object sender, EventArgs e)
        {
            new frmPrintTemplate().ShowDialog();

        }

        private void txtRemark_KeyPress(object sender, KeyPressEventArgs e)
        {
            // 检测是否为回车键 (KeyChar 0x0D 对应 Enter 键)
            if (e.KeyChar == (char)Keys.Enter)
            {
                // The remark text is written to the ini file before parsing starts. The parse task
                // is not awaited, so the key handler returns at once.
                PublicClass.WriteIni("卡盘", "轴1", txtRemark.Text);
                ParseAndFillFabricAddressAsync("轴1"); // 调用轴号解析方法

            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
