using System;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    //コントローラーの設定ダイアログ
    public partial class FicConfigDialog : Form
    {
        public int FicNum { get; set; }
        public int FanTach { get; set; }
        public int FanTachNum { get; set; }
        public event EventHandler<SendEventArgs> SendEvent;

        public void UpdateThpDisplay()
        {
        }
    }
}
