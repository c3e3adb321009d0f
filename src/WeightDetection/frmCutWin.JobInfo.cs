/*
 * Loads a work order on a background task and passes every control update back through SafeInvoke.
 * The chain is: QueryBill, then UpdateJobInfoUI, which stores lastBillData. Next comes
 * GetBillDetail, then UpdatePartsListUI, which selects the first part. Last is getFabricList,
 * which reads lastBillData and lblSpec. The same partial class also handles the result of deleting
 * a printed record, which removes it from the grid and both cached lists, and it releases the PLC
 * timer and client when the form closes.
 */
using Newtonsoft.Json;
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using static WeightDetection.PublicClass;

namespace WeightDetection
{
    public partial class frmCutWin : UIForm
    {
        /// <summary>
        /// Shows an error when the result is null or its code is not "0". In the success branch the
        /// grid is changed directly, without SafeInvoke, so this must be called on the UI thread.
        /// </summary>
        private void HandleDeleteResult(dynamic result, int selectedIndex,int printedId)
        {
            if (result == null)
            {
                SafeInvoke(() =>
                {
                    Sunny.UI.FormEx.ShowErrorDialog2(this, $"删除失败，详细原因请查看日志", false, 0);
                });
            }
            else if (result.code != "0")
            {
                SafeInvoke(() =>
                {
                    Sunny.UI.FormEx.ShowErrorDialog2(this, $"删除失败，{result.msg}", false, 0);
                });
            }
            else
            {
                // selectedIndex must be a valid grid row, or RemoveAt throws. The cached lists are
                // filtered by printedId, not by position, so every matching entry is removed.
                dgvPrintedList.Rows.RemoveAt(selectedIndex);
                if (PrintedList != null)
                {
                    PrintedList.RemoveAll(p => p.id == printedId);
                }
                if (printedBlemishList != null)
                {
                    printedBlemishList.RemoveAll(p => p.PrintedId == printedId);
                }
                Sunny.UI.FormEx.ShowSuccessTip(this, "已成功删除！", 1000, true);
            }
        }

        /// <summary>
        /// Event handlers are removed before disposal, so a late timer tick or connection status
        /// event cannot reach a form that is closing.
        /// </summary>
        private void frmCutWin_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (panelPLC != null)
            {
                panelPLC.DoubleClick -= PanelPLC_DoubleClick;
            }
            // 在窗体关闭事件中释放资源
            if (plcStatusTimer != null)
            {
                plcStatusTimer.Stop();
                plcStatusTimer.Dispose();
                // Setting the field to null means the null checks skip it if this handler runs
                // again.
                plcStatusTimer = null;
            }
            if (plcClient != null)
            {
                // Any exception from unsubscribing or disposing the client is caught and ignored,
                // so the form still closes.
                try
                {
                    plcClient.ConnectionStatusChanged -= OnPlcConnectionStatusChanged;
                    plcClient.Dispose();
                    plcClient = null;
                }
                catch (Exception ex)
                {
                }
            }
        }
        /// <summary>
        /// Empties the five fields that parsing fills and that saving reads. viewCount becomes
        /// empty, and btnSave_Click sends that empty text.
        /// </summary>
        private void clearForm()
        {
            txtBatch.Text = string.Empty;
            txtCheckId.Text = string.Empty;
            txtItemName.Text = string.Empty;
            txtRemark.Text = string.Empty;
            txtViewCount.Text = string.Empty;
        }
        /// <summary>
        /// The labels are first reset to bare captions, so the previous order's values are not
        /// shown while the query runs.
        /// </summary>
        private void LoadJobInfo(string jobId, string cutCode)
        {
            // 在UI线程上重置界面
            SafeInvoke(() =>
            {
                pnJobIdQuery.Visible = false;
                clearForm();
                lblcompanyname.Text = "切割程序号:";
                lbldyeitemname.Text = "项目名称:";
                lbldyeitemspec.Text = "面料零件号:";
                lbldyeitemweight.Text = "层数:";
                lbldyeitemtemper.Text = "工艺:";
                lblexpgoodscount.Text = "切割次数:";
            });
            System.Threading.Tasks.Task.Run(() =>
            {
                try
                {
                    // Only jobId and cutCode are passed; the three other filters are empty
                    // strings.
                    PublicClass.QueryBillResponse billResponse = PublicClass.QueryBill(jobId, "", "","", cutCode);
                    if (billResponse != null && billResponse.code == "0")
                    {
                        // An empty result stops here, so no parts or fabric are loaded.
                        if (billResponse.data.Count == 0)
                        {
                            // 在UI线程显示错误消息
                            SafeInvoke(() =>
                            {
                                Sunny.UI.FormEx.ShowErrorDialog2(this, "未获取到工单信息！", false, 0);
                            });
                            return;
                        }
                        // 在UI线程更新界面
                        SafeInvoke(() =>
                        {
                            // Only the first returned bill is used, and the detail query below
                            // uses the same bill's ids.
                            UpdateJobInfoUI(billResponse.data[0]);
                        });

                        // 获取部件详情
                        PublicClass.BillDetailResponse detailResponse = PublicClass.GetBillDetail(billResponse.data[0].billid, billResponse.data[0].dyeitem2code);
                        // When the parts list fails, only the error is shown; the code still goes
                        // on to load the fabric list.
                        if (detailResponse != null && detailResponse.code == "0")
                        {
                            SafeInvoke(() =>
                            {
                                UpdatePartsListUI(detailResponse.data);
                            });
                        }
                        else
                        {
                            SafeInvoke(() =>
                            {
                                Sunny.UI.FormEx.ShowErrorDialog2(this, "获取零件列表失败：" + (detailResponse?.msg ?? "未知错误"), false, 0);
                            });
                        }
                    }
                    else
                    {
                        // 在UI线程显示错误消息
                        SafeInvoke(() =>
                        {
                            Sunny.UI.FormEx.ShowErrorDialog2(this, "获取工单信息失败：" + (billResponse?.msg ?? "未知错误"), false, 0);
                        });
                        return;
                    }
                    // 获取面料信息
                    SafeInvoke(() =>
                    {
                        // Called through SafeInvoke because getFabricList reads lblSpec.Text, a
                        // control, on the calling thread.
                        getFabricList();
                    });
                }
                catch (Exception ex)
                {
                    // 在UI线程显示错误消息
                    SafeInvoke(() =>
                    {
                        Sunny.UI.FormEx.ShowErrorDialog2(this, "加载工单信息失败：" + ex.Message, false, 0);
                    });
                }
            });
        }

        /// <summary>
        /// 在UI线程更新工单信息
        /// </summary>
        private void UpdateJobInfoUI(PublicClass.BillData billData)
        {
            // 存储当前工单信息
            lastBillData = billData;

            // 更新工艺信息
            lblcompanyname.Text = $"切割程序号:{billData.companyname}";
            lbldyeitemname.Text = $"项目名称:{billData.dyeitemname}";
            lbldyeitemspec.Text = $"面料零件号:{billData.dyeitemspec}";
            lbldyeitemweight.Text = $"层数:{billData.dyeitemweight}";
            lbldyeitemtemper.Text = $"工艺:{billData.dyeitemtemper}";
            lblexpgoodscount.Text = $"切割次数:{billData.expgoodscount}";
        }
        /// <summary>
        /// 在UI线程更新零件列表
        /// </summary>
        private void UpdatePartsListUI(List<PublicClass.BillDetailItem> detailData)
        {
            // AddCards builds one card per detail item and returns the first card, or null when
            // there is none. Clicking that card here selects the first part as if the user had
            // clicked it.
            PartsCard firstCard = PartsCard.AddCards(flpPartList, detailData, PartsCard_Click);
            if (firstCard != null)
            {
                PartsCard_Click(firstCard, EventArgs.Empty);
            }
        }

        /// <summary>
        /// lblSpec is read on the UI thread before the task starts. The task itself reads only
        /// lastBillData and the captured spec.
        /// </summary>
        private void getFabricList()
        {
            string spec = lblSpec.Text;
            // 在后台获取数据
            System.Threading.Tasks.Task.Run(() =>
            {
                try
                {
                    // 获取面料信息
                    PublicClass.FabricInfoResponse fabricResponse = PublicClass.GetFabricInfo(lastBillData.billid,"切割", spec);

                    // 在UI线程更新面料信息
                    SafeInvoke(new Action(() =>
                    {
                        // The response is passed on exactly as received, including a null or a
                        // failure code.
                        UpdateFabricListUI(fabricResponse);
                    }));
                }
                catch (Exception ex)
                {
                    // 在UI线程显示错误消息
                    SafeInvoke(new Action(() =>
                    {
                        Sunny.UI.FormEx.ShowErrorDialog2(this, "获取面料信息失败：" + ex.Message, false, 0);
                    }));
                }
            });
        }
    }
}
