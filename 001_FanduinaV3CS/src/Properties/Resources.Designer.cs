namespace FanduinaV3CS.Properties
{
    //Properties/Resources.resx の文字列
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new global::System.Resources.ResourceManager("FanduinaV3CS.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static string ErrCoreTempRun
        {
            get { return ResourceManager.GetString("ErrCoreTempRun", resourceCulture); }
        }

        internal static string ErrFanName
        {
            get { return ResourceManager.GetString("ErrFanName", resourceCulture); }
        }

        internal static string ErrFanThm
        {
            get { return ResourceManager.GetString("ErrFanThm", resourceCulture); }
        }

        internal static string ErrInputNumeric
        {
            get { return ResourceManager.GetString("ErrInputNumeric", resourceCulture); }
        }

        internal static string ErrInputInterval
        {
            get { return ResourceManager.GetString("ErrInputInterval", resourceCulture); }
        }

        internal static string ErrInputValue
        {
            get { return ResourceManager.GetString("ErrInputValue", resourceCulture); }
        }

        internal static string ErrLHMRun
        {
            get { return ResourceManager.GetString("ErrLHMRun", resourceCulture); }
        }

        internal static string ErrLogWrite
        {
            get { return ResourceManager.GetString("ErrLogWrite", resourceCulture); }
        }

        internal static string ErrOHMRun
        {
            get { return ResourceManager.GetString("ErrOHMRun", resourceCulture); }
        }

        internal static string ErrPortAlreadyOpened
        {
            get { return ResourceManager.GetString("ErrPortAlreadyOpened", resourceCulture); }
        }

        internal static string ErrPortOpen
        {
            get { return ResourceManager.GetString("ErrPortOpen", resourceCulture); }
        }

        internal static string ErrSettingsLoad
        {
            get { return ResourceManager.GetString("ErrSettingsLoad", resourceCulture); }
        }

        internal static string ErrSettingsSave
        {
            get { return ResourceManager.GetString("ErrSettingsSave", resourceCulture); }
        }

        internal static string ErrSpeedFanRun
        {
            get { return ResourceManager.GetString("ErrSpeedFanRun", resourceCulture); }
        }

        internal static string ErrTstopValue
        {
            get { return ResourceManager.GetString("ErrTstopValue", resourceCulture); }
        }

        internal static string ErrWordPadStart
        {
            get { return ResourceManager.GetString("ErrWordPadStart", resourceCulture); }
        }

        internal static string ErrorMessage
        {
            get { return ResourceManager.GetString("ErrorMessage", resourceCulture); }
        }

        internal static string ExThermoNoSubs
        {
            get { return ResourceManager.GetString("ExThermoNoSubs", resourceCulture); }
        }

        internal static string ExThermoPleaseSelect
        {
            get { return ResourceManager.GetString("ExThermoPleaseSelect", resourceCulture); }
        }

        internal static string InformationMessage
        {
            get { return ResourceManager.GetString("InformationMessage", resourceCulture); }
        }

        internal static string ListExpand
        {
            get { return ResourceManager.GetString("ListExpand", resourceCulture); }
        }

        internal static string ListNormal
        {
            get { return ResourceManager.GetString("ListNormal", resourceCulture); }
        }

        internal static string MsgCoreTempRun
        {
            get { return ResourceManager.GetString("MsgCoreTempRun", resourceCulture); }
        }

        internal static string MsgFanStop
        {
            get { return ResourceManager.GetString("MsgFanStop", resourceCulture); }
        }

        internal static string MsgLHMRun
        {
            get { return ResourceManager.GetString("MsgLHMRun", resourceCulture); }
        }

        internal static string MsgMouseOverSet
        {
            get { return ResourceManager.GetString("MsgMouseOverSet", resourceCulture); }
        }

        internal static string MsgMouseOverSet2
        {
            get { return ResourceManager.GetString("MsgMouseOverSet2", resourceCulture); }
        }

        internal static string MsgOHMRun
        {
            get { return ResourceManager.GetString("MsgOHMRun", resourceCulture); }
        }

        internal static string MsgOverThm
        {
            get { return ResourceManager.GetString("MsgOverThm", resourceCulture); }
        }

        internal static string MsgSpeedFanRun
        {
            get { return ResourceManager.GetString("MsgSpeedFanRun", resourceCulture); }
        }

        internal static string ReadmeFileName
        {
            get { return ResourceManager.GetString("ReadmeFileName", resourceCulture); }
        }

        internal static string SerialDataPause
        {
            get { return ResourceManager.GetString("SerialDataPause", resourceCulture); }
        }

        internal static string SerialDataShow
        {
            get { return ResourceManager.GetString("SerialDataShow", resourceCulture); }
        }

        internal static string SpeedNormal
        {
            get { return ResourceManager.GetString("SpeedNormal", resourceCulture); }
        }

        internal static string SpeedSlow
        {
            get { return ResourceManager.GetString("SpeedSlow", resourceCulture); }
        }

        internal static string WarningMessage
        {
            get { return ResourceManager.GetString("WarningMessage", resourceCulture); }
        }
    }
}
