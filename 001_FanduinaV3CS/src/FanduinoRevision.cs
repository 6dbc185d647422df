/*
 * Derives a controller's fan and sensor counts and feature flags from its firmware name,
 * recomputing all of them each time Firm is assigned.
 */
using System;
using System.Globalization;

namespace FanduinaV3CS
{
    //ファームウェア名（Firm）による機能制御
    //ファームウェア名は "F<版>.<改訂>"。F0.xx と F1.xx はファン4・温度センサー4（内部のみ）、
    //F2.00 以降はファン6（PWM出力4）・温度センサー6（内部4＋外部2）と Thp・パルス数設定を持つ。
    //読めない名前は F0.00 と同じに扱う。
    public class FanduinoRevision
    {
        private string firm = "F0.00";

        public int MaxFan { get; private set; }
        public int MaxThm { get; private set; }
        public int MaxPWM { get; private set; }
        public int ImpThm { get; private set; }
        public int ExpThm { get; private set; }
        public int ThpThm { get; private set; }
        public bool IsCSFAvailable { get; private set; }
        public bool IsManualAvailable { get; private set; }
        public bool IsMaxThmAvailable { get; private set; }
        public bool IsExpThmAvailable { get; private set; }
        public bool IsThmThpAvailable { get; private set; }
        public bool IsFanPlsAvailable { get; private set; }

        public FanduinoRevision()
        {
            // Runs the setter once so the properties hold the F0.00 values before any real name
            // arrives.
            Firm = firm;
        }

        public string Firm
        {
            get { return firm; }
            set
            {
                firm = value;
                double version;
                // Null becomes empty, spaces and leading F or f are removed, and the rest is
                // parsed with the invariant culture so '.' is the decimal point in every locale:
                // "F2.00" gives 2.0 and "F1.10" gives 1.1.
                string number = (value ?? "").Trim().TrimStart('F', 'f');
                if (!double.TryParse(number, NumberStyles.Float, CultureInfo.InvariantCulture, out version))
                {
                    version = 0;
                }
                // Only the number decides: "F10.0" also counts as full, while "F1.99" does not.
                bool full = version >= 2.0;
                MaxFan = full ? 6 : 4;
                MaxPWM = 4;
                ImpThm = 4;
                ExpThm = full ? 2 : 0;
                MaxThm = ImpThm + ExpThm;
                ThpThm = full ? MainForm.FicThpMax : 0;
                IsCSFAvailable = true;
                IsManualAvailable = true;
                IsMaxThmAvailable = true;
                IsExpThmAvailable = full;
                IsThmThpAvailable = full;
                IsFanPlsAvailable = full;
            }
        }
    }
}
