using System.IO.Ports;
using System.Threading;

namespace FanduinaV3CS
{
    //コントローラーボードのシリアルポート
    //Mono の SerialPort は DataReceived を起こさないので、開いている間は受信バッファを見張り、
    //データが来たら DataReceived を別スレッドで起こす（Windows の SerialPort と同じく）。
    public class SafeSerialPort : SerialPort
    {
        public new event SerialDataReceivedEventHandler DataReceived;

        //Mono の SerialPort は DiscardNull を持たない（null は捨てずに読む: プログラムの設定どおり）
        public new bool DiscardNull { get; set; }

        public new void Open()
        {
            base.Open();
            Thread watcher = new Thread(WatchReceived);
            watcher.IsBackground = true;
            watcher.Start();
        }

        private void WatchReceived()
        {
            while (IsOpen)
            {
                try
                {
                    if (BytesToRead > 0 && DataReceived != null)
                    {
                        DataReceived(this, null);
                    }
                }
                catch
                {
                    // The port was closed under the reader.
                }
                Thread.Sleep(20);
            }
        }
    }
}
