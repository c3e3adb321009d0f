/*
 * Rebuilds the printed-fabric grid from a dynamic response: the grid is cleared, then filled with
 * one row per list item when code is "0", or else the response's msg is shown as an error.
 */
using System.Windows.Forms;
using Sunny.UI;
using Newtonsoft.Json;
using System.Net.Http;

namespace WeightDetection
{
    public partial class frmCutWin : UIForm
    {
        //更新已印花面料列表
        private void UpdateFabricListUI(dynamic fabricResponse)
        {
            // 清空已印花面料列表
            dgvPrintedList.Rows.Clear();

            // 检查请求成功且有数据
            if (fabricResponse != null &&
                fabricResponse.code == "0" &&
                fabricResponse.data != null &&
                fabricResponse.data.list != null)
            {

                // 遍历每个面料项，逐行添加到列表
                foreach (var fabric in fabricResponse.data.list)
                {
                    var id = fabric.id.ToString();
                    var fabricId = fabric.fabricid;
                    // Missing part code, batch and remark become empty cells instead of null.
                    var fabricPartCode = fabric.fabricpartcode ?? "";
                    var batch = fabric.batch ?? "";
                    // Formats meters to two decimals, so 12.5 shows as 12.50.
                    var meters = fabric.meters.ToString("F2");
                    var remark = fabric.remark ?? "";


                    // Values fill cells by column position, so this order must match the grid's
                    // column order.
                    dgvPrintedList.Rows.Add(id, fabricId, fabricPartCode, batch, meters,remark);

                }
                // 列表有数据时选中第一行
                if (dgvPrintedList.Rows.Count > 0)
                {
                    dgvPrintedList.Rows[0].Selected = true;
                }
            }
            else if (fabricResponse != null)
            {
                // A null response skips this branch and leaves the grid empty without any message.
                SafeInvoke(() => this.ShowErrorDialog2(string.Format("获取面料信息失败：{0}", (object)fabricResponse.msg)));
            }
        }
    }
}
