/*
 * Dialog for the periodic current-data save settings. On Load it shows the enable flag, interval
 * and folder from FanduinaSettings. OK checks the interval and writes all three values back, and
 * Cancel closes without writing anything.
 */
using System;
using System.Windows.Forms;

namespace FanduinaV3CS
{
    //現在値の保存設定ダイアログ（FanduinaV3.txt を書く間隔とフォルダ）
    public partial class SaveCurrentDataSettingDialog : Form
    {
        public SaveCurrentDataSettingDialog()
        {
            InitializeComponent();
            // The Load handler is attached here, not in the designer code.
            Load += SaveCurrentDataSettingDialog_Load;
        }

        //現在の設定を表示
        private void SaveCurrentDataSettingDialog_Load(object sender, EventArgs e)
        {
            checkEnable.Checked = FanduinaSettings.SaveCurrentDataEnable;
            boxInterval.Text = FanduinaSettings.SaveCurrentDataInterval.ToString();
            boxFolder.Text = FanduinaSettings.SaveCurrentDataFolder;
        }

        private void buttonFolder_Click(object sender, EventArgs e)
        {
            // Browsing starts at the folder already typed, and the chosen path is kept only if the
            // user presses OK.
            FolderBrowserDialog folderDialog = new FolderBrowserDialog();
            folderDialog.SelectedPath = boxFolder.Text;
            if (folderDialog.ShowDialog() == DialogResult.OK)
            {
                boxFolder.Text = folderDialog.SelectedPath;
            }
            folderDialog.Dispose();
        }

        //設定の反映　間隔は1秒以上の整数
        private void buttonOK_Click(object sender, EventArgs e)
        {
            int interval;
            // Empty text, non-digit text, or a number out of int range is rejected, and the dialog
            // stays open.
            if (!int.TryParse(boxInterval.Text, out interval))
            {
                MessageBox.Show(Properties.Resources.ErrInputNumeric, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // "0" or "-5" is rejected and "1" is accepted.
            if (interval < 1)
            {
                MessageBox.Show(Properties.Resources.ErrInputInterval, Properties.Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Settings change only after both checks pass, so a rejected entry leaves all three
            // unchanged; the folder text is not checked.
            FanduinaSettings.SaveCurrentDataEnable = checkEnable.Checked;
            FanduinaSettings.SaveCurrentDataInterval = interval;
            FanduinaSettings.SaveCurrentDataFolder = boxFolder.Text;
            Close();
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
