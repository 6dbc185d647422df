/*
 * Shows one fan's name, tach reading and duty in three labels. The constructor records the
 * controller and fan numbers in fanData. Setting FanData later replaces that whole value, numbers
 * included, and rewrites the labels from it.
 */
using System.Windows.Forms;

namespace FanduinaV3CS
{
    /// <summary>
    /// ファンの番号、名前、エラー情報などを表示するユーザーコントロールライブラリ
    /// </summary>
    public partial class FicFanInfo : UserControl
    {
        //ファンの情報

        /// <summary>
        /// ファンの情報をプロパティ化
        /// </summary>
        FanDataStruct fanData;
        public FanDataStruct FanData
        { 
            get { return fanData; }
            set { 
                fanData = value;
                fanName.Text = value.FanName;
                fanTach.Text = value.FanTach.ToString();
                // Duty is printed with one decimal place; tach is printed as is.
                fanDuty.Text = value.FanDuty.ToString("0.0");
            }
        }


        /// <summary>
        /// コンストラクタ
        /// （ファンの番号を受け取り、フィールドに保存）
        /// </summary>
        /// <param name="FicNum"></param>
        /// <param name="FanNum"></param>
        public FicFanInfo(int FicNum, int FanNum)
        {
            InitializeComponent();
            
            fanData.FicNum = FicNum;
            fanData.FanNum =FanNum;
        }
    }
}
