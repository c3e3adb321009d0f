/*
 * Shows the login screen, checks the entered credentials through PublicClass.UserLogin, and on
 * success opens the window chosen by the constructor argument. The constructor sets up the shared
 * PublicClass.dataEntity and the report setup before the form loads. Load then fills in remembered
 * credentials from that entity, and a successful login writes them back when remembering is on.
 */
using Sunny.UI;
using System;
using System.Windows.Forms;
using static WeightDetection.PublicClass;

namespace WeightDetection
{
    public partial class frmLogin : UILoginForm
    {
        string mOpenFrm = "";
        public frmLogin(string pOpenFrm = "frmMain")
        {
            InitializeComponent();

            PublicClass.dataEntity = new data();
            lblTitle.Text = PublicClass.ReadIni("APP", "应用名称", "裁片追溯系统");

            PublicClass.InitializeReport();

            if (!getDataEntity())
            {
                // If the configuration cannot be read, an error dialog is shown and the
                // application exits.
                this.ShowErrorDialog2("配置文件读取失败，请检查data.txt文件是否存在或格式是否正确。", false, 0);
                Application.Exit();
            }

            mOpenFrm = pOpenFrm;
        }

        private void FLogin_ButtonLoginClick(object sender, EventArgs e)
        {
            LoginResponse result = PublicClass.UserLogin(UserName, Password, null);
            // Only code "0" counts as success; a null response or any other code shows the error
            // tip instead.
            if (result != null && result.code == "0")
            {
                // 记住账号密码
                if (PublicClass.dataEntity.RememberPassword)
                {
                    // The credentials are saved only while RememberPassword is set.
                    PublicClass.dataEntity.LastUser = UserName;
                    PublicClass.dataEntity.LastPassword = Password;
                    PublicClass.updateDataTxt();
                }

                PublicClass.SetCurrentUserInfo(result.data.shortNumber, result.data.workId.ToString(), UserName, result.data.userName);

                IsLogin = true;
                Form form = null;
                // A numeric target opens a report, so "12" gives frmReport("12"); "cut" in any
                // letter case opens frmCut; anything else, including the default "frmMain", opens
                // frmMain.
                if (StringEx.IsNumber(mOpenFrm))
                {
                    form = new frmReport(mOpenFrm);
                }
                else if (mOpenFrm.Equals("cut", StringComparison.OrdinalIgnoreCase))
                {
                    form = new frmCut(result.data.userName, UserName);
                }
                else
                {
                    form = new frmMain(result.data.userName, UserName);
                }
                form.Show();
                // The login form is hidden rather than closed.
                this.Hide();
            }
            else
            {
                this.ShowErrorTip("用户名或者密码错误。", 1000, true);
            }
        }

        private void frmLogin_ButtonCancelClick(object sender, EventArgs e)
        {
            Application.Exit();
        }

        private void frmLogin_Load(object sender, EventArgs e)
        {
            PublicClass.checkUpdate();
            if (PublicClass.dataEntity.RememberPassword)
            {
                UserName = PublicClass.dataEntity.LastUser;
                Password = PublicClass.dataEntity.LastPassword;
            }
        }
    }
}
