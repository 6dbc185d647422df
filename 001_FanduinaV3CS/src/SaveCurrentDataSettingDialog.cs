using System.Windows.Forms;

namespace FanduinaV3CS
{
    //現在値の保存設定ダイアログ
    public partial class SaveCurrentDataSettingDialog : Form
    {
    }
}
