/*
 * Edits the program settings in a property grid and saves them through PublicClass.updateDataTxt.
 * The grid works on a copy made by serializing PublicClass.dataEntity to JSON and back, or on
 * fresh defaults when dataEntity is null. Edits therefore touch no shared object until Save
 * assigns the copy to dataEntity, writes it out and closes the form with OK.
 */
using Newtonsoft.Json;
using Sunny.UI;
using System;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// 系统设置：编辑 data.txt
    /// </summary>
    public partial class frmSettings : UIForm
    {
        // 在副本上编辑，保存时才替换当前设置
        private readonly PublicClass.data settings;

        public frmSettings()
        {
            InitializeComponent();
            settings = JsonConvert.DeserializeObject<PublicClass.data>(JsonConvert.SerializeObject(PublicClass.dataEntity ?? new PublicClass.data()));
            pgSettings.SelectedObject = settings;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            try
            {
                PublicClass.dataEntity = settings;
                PublicClass.updateDataTxt();
                this.ShowSuccessTip("设置已保存");
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                PublicClass.WriteLog("ERROR", "保存设置失败: " + ex.Message);
                this.ShowErrorDialog2("保存设置失败：" + ex.Message);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
