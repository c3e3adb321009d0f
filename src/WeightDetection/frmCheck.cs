/*
 * Reuses frmCut's job list, passing two empty strings to its constructor. It loads the settings
 * and the report itself, and overrides CreateJobForm so the chosen job opens in frmMain.
 */
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 检验工单列表（启动参数 pojuan，无需登录）：与 frmCut 相同的工单列表，打开的是称重检验窗体 frmMain
    /// </summary>
    public class frmCheck : frmCut
    {
        public frmCheck() : base("", "")
        {
            // 不经过登录窗体，这里读取配置并准备打印
            PublicClass.getDataEntity();
            PublicClass.InitializeReport();
            Text = "称重检验 操作人：未知用户";
        }

        protected override Form CreateJobForm(string userName, string userCode, string jobId, string cutCode)
        {
            frmMain frm = new frmMain(userName, userCode);
            // The job and cut code are set before the form is returned to frmCut.
            frm.SetJobId(jobId, cutCode);
            return frm;
        }
    }
}
