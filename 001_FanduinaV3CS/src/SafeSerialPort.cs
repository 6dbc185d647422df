using System.IO.Ports;

namespace FanduinaV3CS
{
    //コントローラーボードのシリアルポート
    public class SafeSerialPort : SerialPort
    {
    }
}
