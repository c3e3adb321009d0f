/*
 * Wraps PLC setup and connection in two short calls, and defines three small holder classes used
 * by the fabric barcode parsing and PLC startup code. One holds a caught exception and shows it as
 * the PLC init error dialog. The second holds the form, the scanned barcode, the axis and a cached
 * save delegate. The third holds a parse response, copies its fields into the form's text boxes
 * and then queues a save.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Forms;
using Sunny.UI;

namespace WeightDetection
{
    public partial class frmCutWin : UIForm
    {
        private void SetupPlc() => this.InitializePlcUI();

        private async Task ConnectPlcAsync()
        {
            await this.ConnectToPlcAsync();
        }

        private sealed class PlcInitErrorContext
        {
            public Exception ex;
            public frmCutWin form;

            internal void ShowError() =>
                FormEx.ShowErrorDialog2(this.form, "PLC初始化失败: " + this.ex.Message, false, 0);
        }

        private sealed class FabricParseContext
        {
            public frmCutWin form;
            public string fabricBarcode;
            public string axis;
            public Action saveAction;

            /// <summary>
            /// Runs the same path as pressing the save button, with null sender and args, so all of
            /// btnSave_Click's checks still apply.
            /// </summary>
            internal void Save() => this.form.btnSave_Click(null, null);

            /// <summary>
            /// Puts the raw barcode into the remark box so the operator can see which scan could
            /// not be parsed.
            /// </summary>
            internal void ShowParseError() => this.form.txtRemark.Text = "解析错误=>" + this.fabricBarcode;
        }

        private sealed class FabricParseResultContext
        {
            public PublicClass.ParseGardaLiaCheckResponse parseResult;
            public frmCutWin.FabricParseContext context;

            internal void ApplyResult()
            {
                this.context.form.txtItemName.Text = this.parseResult.data.itemcode ?? "";
                this.context.form.txtBatch.Text = this.parseResult.data.taskno ?? "";
                this.context.form.txtCheckId.Text = this.parseResult.data.checkcode ?? "";
                // A null count becomes "0", so the later save sends "0" as viewCount, not an empty
                // string.
                this.context.form.txtViewCount.Text = this.parseResult.data.ycount ?? "0";
                this.context.form.txtRemark.Text = this.parseResult.data.remark ?? this.context.fabricBarcode;
                // BeginInvoke posts the save to the UI message loop, so it runs only after the
                // fields above are filled; btnSave_Click reads them. The delegate is created once
                // and kept in saveAction for later calls.
                this.context.form.BeginInvoke(this.context.saveAction ?? (this.context.saveAction = new Action(this.context.Save)));
                PublicClass.WriteLog("FABRIC_PARSE", this.context.axis + "解析甲方检验条码成功: " + this.context.fabricBarcode);
            }

            internal void ShowParseFailure() => this.context.form.txtRemark.Text =
                "解析失败=>" + this.context.fabricBarcode + " => " + this.parseResult.msg;
        }
    }
}
