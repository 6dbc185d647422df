/*
 * Gathers temperature readings from several kinds of source into cached ExThermoEnumArgs objects
 * and hands those objects out to callers. The sources are the fan controllers' own sensors (type
 * 1), video adapters (type 2), disk failure-predict data from WMI (type 3) and four external
 * monitoring programs (type 9, sub-types 0 to 3). ExThermoEnumRequest gives the caller the cache
 * for a type, reading it at once only when it has never succeeded or a rapid read is asked for,
 * and marks it used. ExThermoEnumEventTimerAction later refreshes only the caches marked since its
 * last run and clears the marks. For external programs, a failed read can start the program from a
 * stored path, and can ask the user once to choose its executable.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using System.Diagnostics;
using System.Management;
using System.Runtime.InteropServices;
using GetCoreTempInfoNET;

namespace FanduinaV3CS
{
    public static class ExThermoClass
    {
        // OTHW = Hardware temp., EXT = CoreTemp, SpeedFan, OpenHardwareMonitor, LibreHardwareMonitor 
        private static ExThermoEnumArgs OTHdata = new ExThermoEnumArgs(1);
        /// <summary>
        /// One cache per source and sub-type. Each object is handed out by reference, so every
        /// caller of the same source shares it.
        /// </summary>
        private static ExThermoEnumArgs GPUdata = new ExThermoEnumArgs(2);
        private static ExThermoEnumArgs HDDdata = new ExThermoEnumArgs(3);
        private static ExThermoEnumArgs EXT_CTdata = new ExThermoEnumArgs(9, 0);
        private static ExThermoEnumArgs EXT_SFdata = new ExThermoEnumArgs(9, 1);
        private static ExThermoEnumArgs EXT_OHMdata = new ExThermoEnumArgs(9, 2);
        private static ExThermoEnumArgs EXT_LHMdata = new ExThermoEnumArgs(9, 3);
        /// <summary>
        /// Each flag is set by ExThermoEnumRequest and cleared by ExThermoEnumEventTimerAction
        /// after its refresh, so the timer polls only sources requested since the previous tick.
        /// </summary>
        private static bool dataOTHUsed = false;
        private static bool dataGPUUsed = false;
        private static bool dataHDDUsed = false;
        private static bool dataEXT_CTUsed = false;
        private static bool dataEXT_SFUsed = false;
        private static bool dataEXT_OHMUsed = false;
        private static bool dataEXT_LHMUsed = false;

        /// <summary>
        /// Replaced with a new searcher on every HDDEnum call; this initial instance is never
        /// queried.
        /// </summary>
        private static ManagementObjectSearcher searcherHDD = new ManagementObjectSearcher();

        /// <summary>
        /// Keeps the choose-executable dialog to at most one showing per run.
        /// </summary>
        private static bool MsgCTRunShown = false;
        /// <summary>
        /// Set before the launch is tried, so the launch is tried at most once per run, even when
        /// it throws.
        /// </summary>
        private static bool CoreTempStarted = false;
        /// <summary>
        /// A new instance is created on every CoreTempEnum call.
        /// </summary>
        private static CoreTempInfo CTInfo;

        /// <summary>
        /// Written by reference by the SpeedFan reader: the count of readings and a buffer of up to
        /// 32 raw readings in hundredths of a degree.
        /// </summary>
        private static int numTemp;
        private static int[] sfTemps = new int[32];
        private static bool msgSFRunShown = false;
        private static bool startedSF = false;

        /// <summary>
        /// Unlike the CoreTemp flag, the Started flag here is set only after a successful read or
        /// launch, so a failed launch is tried again on the next call.
        /// </summary>
        private static bool MsgOHMRunShown = false;
        private static bool OHMStarted = false;

        private static bool MsgLHMRunShown = false;
        private static bool LHMStarted = false;

        /// <summary>
        /// Native GPU temperature entry points for 32-bit and 64-bit processes; GPUEnum picks one
        /// by pointer size and treats a return value of 0 as success.
        /// </summary>
        [DllImport("nvsulib32.dll", EntryPoint = "GetGpuTemperatureDll", CallingConvention = CallingConvention.Cdecl)]
        public static extern UInt32 GetGpuTemperatureDll32(ref UInt32 CoreTemp, ref UInt32 a, ref UInt32 b);

        [DllImport("nvsulib64.dll", EntryPoint = "GetGpuTemperatureDll", CallingConvention = CallingConvention.Cdecl)]
        public static extern UInt32 GetGpuTemperatureDll64(ref UInt32 CoreTemp, ref UInt32 a, ref UInt32 b);

        /// <summary>
        /// The caller's object is only used to pick a cache and is then replaced by a reference to
        /// that cache, so later changes the caller makes show up for every other holder of it. An
        /// unknown type or sub-type leaves e as it was, with no read and no mark. For example, type
        /// 9, sub-type 2, rapid false, after an earlier success: the cached lists are returned
        /// unchanged and only the used flag is set.
        /// </summary>
        public static void ExThermoEnumRequest(bool rapid, ref ExThermoEnumArgs e)
        {
            if (e.ExThermoType == 9)
            {
                switch (e.ExtSoftType)
                {
                    case 0:
                        // Reads now only when nothing valid is cached yet or a rapid read is asked
                        // for; otherwise the timer will refresh the cache later.
                        if (!EXT_CTdata.Success || rapid) ExThermoEnum(EXT_CTdata);
                        e = EXT_CTdata;
                        dataEXT_CTUsed = true;
                        break;
                    case 1:
                        if (!EXT_SFdata.Success || rapid) ExThermoEnum(EXT_SFdata);
                        e = EXT_SFdata;
                        dataEXT_SFUsed = true;
                        break;
                    case 2:
                        if (!EXT_OHMdata.Success || rapid) ExThermoEnum(EXT_OHMdata);
                        e = EXT_OHMdata;
                        dataEXT_OHMUsed = true;
                        break;
                    case 3:
                        if (!EXT_LHMdata.Success || rapid) ExThermoEnum(EXT_LHMdata);
                        e = EXT_LHMdata;
                        dataEXT_LHMUsed = true;
                        break;
                    default:
                        break;
                }
            }
            else
            {
                switch (e.ExThermoType)
                {
                    case 1:
                        if (!OTHdata.Success || rapid) ExThermoEnum(OTHdata);
                        e = OTHdata;
                        dataOTHUsed = true;
                        break;
                    case 2:
                        if (!GPUdata.Success || rapid) ExThermoEnum(GPUdata);
                        e = GPUdata;
                        dataGPUUsed = true;
                        break;
                    case 3:
                        if (!HDDdata.Success || rapid) ExThermoEnum(HDDdata);
                        e = HDDdata;
                        dataHDDUsed = true;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Runs the same sequence for each source: restore the cache's type fields, read it again,
        /// clear its mark. Restoring the type and sub-type first makes ExThermoEnum dispatch to the
        /// right reader even if a holder of the shared reference changed those public properties.
        /// </summary>
        public static void ExThermoEnumEventTimerAction(Object sender, EventArgs e)
        {
            if (dataOTHUsed)
            {
                OTHdata.ExThermoType = 1;
                ExThermoEnum(OTHdata);
                // Cleared after the read, so a source that no caller requests again is not read on
                // later ticks.
                dataOTHUsed = false;
            }

            if (dataGPUUsed)
            {
                GPUdata.ExThermoType = 2;
                ExThermoEnum(GPUdata);
                dataGPUUsed = false;
            }

            if (dataHDDUsed)
            {
                HDDdata.ExThermoType = 3;
                ExThermoEnum(HDDdata);
                dataHDDUsed = false;
            }

            if (dataEXT_CTUsed)
            {
                // Both type and sub-type are restored, since EXTEnum picks the program by
                // sub-type.
                EXT_CTdata.ExThermoType = 9;
                EXT_CTdata.ExtSoftType = 0;
                ExThermoEnum(EXT_CTdata);
                dataEXT_CTUsed = false;
            }

            if (dataEXT_SFUsed)
            {
                EXT_SFdata.ExThermoType = 9;
                EXT_SFdata.ExtSoftType = 1;
                ExThermoEnum(EXT_SFdata);
                dataEXT_SFUsed = false;
            }

            if (dataEXT_OHMUsed)
            {
                EXT_OHMdata.ExThermoType = 9;
                EXT_OHMdata.ExtSoftType = 2;
                ExThermoEnum(EXT_OHMdata);
                dataEXT_OHMUsed = false;
            }

            if (dataEXT_LHMUsed)
            {
                EXT_LHMdata.ExThermoType = 9;
                EXT_LHMdata.ExtSoftType = 3;
                ExThermoEnum(EXT_LHMdata);
                dataEXT_LHMUsed = false;
            }
        }

        /// <summary>
        /// Dispatches on ExThermoType and returns the Success flag the reader left in e. An unknown
        /// type returns false and leaves e untouched.
        /// </summary>
        public static bool ExThermoEnum(ExThermoEnumArgs e)
        {
            switch (e.ExThermoType)
            {
                case 1:
                    OTHEnum(e);
                    return e.Success;
                case 2:
                    GPUEnum(e);
                    return e.Success;
                case 3:
                    HDDEnum(e);
                    return e.Success;
                case 9:
                    EXTEnum(e);
                    return e.Success;
                default:
                    break;
            }
            return false;
        }

        /// <summary>
        /// Returns true when s matches none of the first n names, using ordinal string equality. n
        /// must not exceed the number of names already added. The readers pass their running entry
        /// count, which equals the list length at that point.
        /// </summary>
        public static bool CheckDupricateString(String s, ExThermoEnumArgs e, int n)
        {
            for (int i = 0; i < n; i++)
            {
                if (s == (String)e.ExThermoName[i]) return false;
            }
            return true;
        }

        /// <summary>
        /// Prepares a value for use inside a single-quoted WQL string literal: backslashes are
        /// doubled and single quotes are backslash-escaped, so a'b\c becomes a\'b\\c. Backslashes
        /// are replaced first; otherwise the backslashes added before quotes would be doubled
        /// again. Null stays null, which becomes an empty value once concatenated into the query.
        /// </summary>
        private static string EscapeWql(string s)
        {
            if (s == null) return null;
            return s.Replace("\\", "\\\\").Replace("'", "\\'");
        }

        /// <summary>
        /// Copies the controllers' own sensor values, skipping controllers whose port is "off".
        /// Names follow the controller index and a 1-based sensor number: controller 0 with two
        /// sensors gives Controller0:Temp1 and Controller0:Temp2. Success is always set, even when
        /// no entries were found.
        /// </summary>
        private static void OTHEnum(ExThermoEnumArgs e)
        {
            int j = 0;

            e.ExThermoName.Clear();
            e.ExThermoValue.Clear();
            for (int i = 0; i < FanduinaSettings.FicMax; i++)
            {
                if (MainForm.Fic[i].PortName != "off")
                {
                    for (int k = 0; k < MainForm.Fic[i].ThmCount; k++)
                    {
                        e.ExThermoName.Add("Controller" + i.ToString() + ":Temp" + (k + 1).ToString());
                        e.ExThermoValue.Add(MainForm.Fic[i].ThmData[k].ThmValue);
                        j++;
                    }
                }
            }
            e.ExThermoCount = j;
            e.Success = true;
        }


        /// <summary>
        /// Adds one entry per video adapter, named from WMI, with 0.0 as the value until a
        /// vendor-specific read replaces it. Success is true when at least one adapter was read.
        /// ExThermoCount counts adapters, not successful reads.
        /// </summary>
        private static void GPUEnum(ExThermoEnumArgs e) 
        {
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(new SelectQuery("Win32_VideoController"));
            string str = "";
            int i = 0;
            try
            {
                i = 0;
                // Lists are cleared and Success reset before the query, so a later failure leaves
                // empty lists with Success false.
                e.ExThermoName.Clear();
                e.ExThermoValue.Clear();
                e.Success = false;
                foreach (ManagementObject mo in searcher.Get())
                {
                    e.ExThermoName.Add(mo["name"].ToString());
                    e.ExThermoValue.Add(0.0);
                    str = Convert.ToString(mo["AdapterCompatibility"]);
                    // Per-adapter guard: an exception while reading one adapter keeps its 0.0
                    // value and moves on to the next adapter.
                    try
                    {
                        // The first vendor test compares the trimmed value in upper case. The
                        // second matches either an upper-case name or a second name compared in
                        // exact case.
                        if (str.ToUpper().Trim() == "NVIDIA")
                        {
                            UInt32 CoreTempConsts = 0, MemoryTempConsts = 0, FanSpeedRPMConsts = 0, rValue = 0;

                            // A pointer size under 8 bytes means a 32-bit process, which must load
                            // the 32-bit library.
                            if (IntPtr.Size < 8)
                            {
                                rValue = GetGpuTemperatureDll32(ref FanSpeedRPMConsts, ref MemoryTempConsts, ref CoreTempConsts);
                            }
                            else
                            {
                                rValue = GetGpuTemperatureDll64(ref FanSpeedRPMConsts, ref MemoryTempConsts, ref CoreTempConsts);
                            }

                            // The value written to the first by-reference argument is the one
                            // stored for this adapter.
                            if (rValue == 0)
                            {
                                e.ExThermoValue[i] = (double)FanSpeedRPMConsts;
                                e.Success = true;
                            }
                        }
                        else if (str.ToUpper().Trim() == "ATI TECHNOLOGIES INC." || str.Trim() == "Advanced Micro Devices, Inc.")
                        {
                            int CoreTemp = 0, deviceNum = 0;
                            // init reports the device number to read. deinit is called only after
                            // init returned 0, whether or not the temperature read succeeded.
                            if (FanduinaAtiTemp.ATITemp.init(ref deviceNum) == 0)
                            {
                                if (FanduinaAtiTemp.ATITemp.GetTemperature(deviceNum, ref CoreTemp) == 0)
                                {
                                    e.ExThermoValue[i] = (double)CoreTemp;
                                    e.Success = true;
                                }
                                FanduinaAtiTemp.ATITemp.deinit();
                            }
                        }
                    }
                    catch
                    {
                    }
                    // i is this card's entry, read or not.
                    i++;
                }

                e.ExThermoCount = i;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reads each disk's failure-predict vendor data from the root\wmi namespace. It scans
        /// 12-byte records that start at offset 2 for the first record whose leading byte is 0xc2,
        /// and takes the byte 5 positions after that record's start as the value. Each disk adds at
        /// most one entry. A disk whose data or name can't be read is skipped by the per-disk
        /// catch. Success is true when any disk produced an entry.
        /// </summary>
        private static void HDDEnum(ExThermoEnumArgs e)
        {
            int i, j;
            byte[] vz;
            int m, n;
            string s;
            int k, k0;

            j = 0;
            e.ExThermoName.Clear();
            e.ExThermoValue.Clear();
            e.Success = false;
            // A new searcher is created on each call, so each call runs a fresh query.
            searcherHDD = new ManagementObjectSearcher("\\root\\wmi", "Select * from MSStorageDriver_FailurePredictData");
            foreach (ManagementObject hddInfo in searcherHDD.Get())
            {
                try
                {
                    vz = (Byte[])(hddInfo.Properties["VendorSpecific"].Value);
                    // Steps one record at a time; vz[i] is a record's leading byte.
                    for (i = 2; i < vz.Length; i += 12)
                    {
                        if (vz[i] == 0xc2)
                        {
                            s = hddInfo.Properties["InstanceName"].Value.ToString();
                            // With "Prod_" present, up to 20 characters after it are taken and cut
                            // at the first backslash past position 0. For example,
                            // SCSI\Disk&Ven_X&Prod_MyDisk\4&1 gives MyDisk\4&1 (10 characters,
                            // under 20), then MyDisk.
                            m = s.IndexOf("Prod_");
                            if (m >= 0)
                            {
                                k0 = s.Length;
                                k = 20;
                                if ((k0 - (m + 5)) < k) k = k0 - (m + 5);
                                s = s.Substring(m + 5, k).Trim();
                                n = s.IndexOf("\\");
                                if (n >= 1) s = s.Substring(0, n).Trim();
                            }
                            else
                            {
                                // Without "Prod_", a fixed 22-character slice from index 8 is
                                // used. A shorter instance name throws, and the catch skips that
                                // disk.
                                s = s.Substring(8, 22);
                            }
                            e.ExThermoName.Add(s);
                            e.ExThermoValue.Add((double)vz[i + 5]);
                            j++;
                            e.Success = true;
                            // Only the first matching record of a disk is used.
                            break;
                        }
                    }
                }
                catch
                {
                }
            }
            e.ExThermoCount = j;
        }

        /// <summary>
        /// Picks the external-program reader by sub-type. An unknown sub-type only clears Success
        /// and leaves the lists and count as they were.
        /// </summary>
        private static void EXTEnum(ExThermoEnumArgs e)
        {
            switch (e.ExtSoftType)
            {
                case 0:
                    CoreTempEnum(e);
                    break;
                case 1:
                    SpeedFanEnum(e);
                    break;
                case 2:
                    OpenHardwareMonitorEnum(e);
                    break;
                case 3:
                    LibreHardwareMonitorEnum(e);
                    break;
                default:
                    e.Success = false;
                    break;
            }

        }

        /// <summary>
        /// Reads per-core values through CoreTempInfo. If the first GetData fails, the program is
        /// started from the stored path, at most once per run. If starting it throws, the user is
        /// told once and may pick the executable; that path is saved only when it starts. A second
        /// GetData follows at once. The lists are cleared only on a successful read, so a failed
        /// call keeps the previous names and values, with Success false.
        /// </summary>
        private static void CoreTempEnum(ExThermoEnumArgs e)
        {
            int i, j, ii;
            int k;
            double Mean, Peak;
            String CPUName;
            String SoftPath;
            bool bSuccessedEn;

            e.Success = false;
            CTInfo = new CoreTempInfo();
            bSuccessedEn = CTInfo.GetData();
            if (!bSuccessedEn)
            {
                try
                {
                    if (!CoreTempStarted)
                    {
                        CoreTempStarted = true;
                        SoftPath = FanduinaSettings.CoreTempPath;
                        Process.Start(SoftPath);
                    }
                }
                catch
                {
                    if (!MsgCTRunShown)
                    {
                        MsgCTRunShown = true;
                        MessageBox.Show(FanduinaV3CS.Properties.Resources.MsgCoreTempRun, FanduinaV3CS.Properties.Resources.InformationMessage, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        OpenFileDialog openFileDialog1 = new OpenFileDialog();
                        openFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                        // Show the Dialog.
                        if (openFileDialog1.ShowDialog() == DialogResult.OK)
                        {
                            SoftPath = Path.GetFullPath(openFileDialog1.FileName);
                            try
                            {
                                Process.Start(SoftPath);
                                FanduinaSettings.CoreTempPath = SoftPath;
                            }
                            catch
                            {
                                MessageBox.Show(FanduinaV3CS.Properties.Resources.ErrCoreTempRun, FanduinaV3CS.Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                        }
                        openFileDialog1.Dispose();
                    }
                }

                // Read again right after the start attempt, whether or not a start was tried.
                bSuccessedEn = CTInfo.GetData();
            }

            // For each CPU, adds one entry per core, followed by CoreMean and CoreMax. Raw
            // readings are indexed across CPUs as core + cpu * cores: with 2 CPUs of 4 cores, CPU
            // 1 core 2 reads GetTemp[6], and the total count is 2 * (4 + 2) = 12.
            if (bSuccessedEn)
            {
                k = 0;
                e.ExThermoName.Clear();
                e.ExThermoValue.Clear();
                uint uiCPU = CTInfo.GetCPUCount;
                uint uiCores = CTInfo.GetCoreCount;
                Mean = 0.0;
                Peak = 0.0;
                CPUName = CTInfo.GetCPUName;
                for (ii = 0; ii < uiCPU; ii++)
                {
                    Mean = 0.0;
                    for (j = 0; j < (int)uiCores; j++)
                    {
                        e.ExThermoName.Add(CPUName+" Core"+j.ToString());
                        e.ExThermoValue.Add(0.0);
                        i = (int)(j + ii * uiCores);
                        // In distance mode the stored value is the CPU's TjMax minus the reading,
                        // so TjMax 100 with reading 35 gives 65.
                        if (CTInfo.IsDistanceToTjMax)
                        {
                            e.ExThermoValue[k] = (double)(CTInfo.GetTjMax[ii] - CTInfo.GetTemp[i]);
                        }
                        else
                        {
                            e.ExThermoValue[k] = (double)CTInfo.GetTemp[i];
                        }
                        // Fahrenheit values are converted to Celsius: 212 becomes (212 - 32) * 5/9
                        // = 100.
                        if (CTInfo.IsFahrenheit) e.ExThermoValue[k] = (((double)e.ExThermoValue[k] - 32) * (5.0 / 9.0));
                        Mean += (double)e.ExThermoValue[k];
                        if ((double)e.ExThermoValue[k] > Peak) Peak = (double)e.ExThermoValue[k];
                        k++;
                    }
                    e.ExThermoName.Add(CPUName + " CoreMean");
                    e.ExThermoValue.Add(Mean / uiCores);
                    k++;
                    e.ExThermoName.Add(CPUName + " CoreMax");
                    e.ExThermoValue.Add(Peak);
                    k++;
                }
                e.ExThermoCount = k;
                e.Success = true;
            }
        }

        /// <summary>
        /// Same start-and-prompt sequence as CoreTempEnum, using the SpeedFan path setting and its
        /// own flags. A successful read gives numTemp entries named by index. The whole body sits
        /// inside a try, so any exception leaves Success false. The lists are cleared only on
        /// success, so a failed call keeps the previous entries.
        /// </summary>
        private static void SpeedFanEnum(ExThermoEnumArgs e)
        {
            int j;
            String SoftPath;

            bool bSuccessedEn = false;
            e.Success = false;
            try
            {
                bSuccessedEn = FanduinaSFTemp.SFTemp.GetSpeedFanTemp(ref numTemp, ref sfTemps);
                if (!bSuccessedEn)
                {
                    try
                    {
                        if (!startedSF)
                        {
                            startedSF = true;
                            SoftPath = FanduinaSettings.SpeedfanPath;
                            Process.Start(SoftPath);
                        }
                    }
                    catch
                    {
                        if (!msgSFRunShown)
                        {
                            msgSFRunShown = true;
                            MessageBox.Show(FanduinaV3CS.Properties.Resources.MsgSpeedFanRun, FanduinaV3CS.Properties.Resources.InformationMessage, MessageBoxButtons.OK, MessageBoxIcon.Information);
                            OpenFileDialog openFileDialog1 = new OpenFileDialog();
                            openFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                            if (openFileDialog1.ShowDialog() == DialogResult.OK)
                            {
                                SoftPath = Path.GetFullPath(openFileDialog1.FileName);
                                try
                                {
                                    Process.Start(SoftPath);
                                    FanduinaSettings.SpeedfanPath = SoftPath;
                                }
                                catch
                                {
                                    MessageBox.Show(FanduinaV3CS.Properties.Resources.ErrSpeedFanRun, FanduinaV3CS.Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }
                            }
                            openFileDialog1.Dispose();
                        }
                    }
                    bSuccessedEn = FanduinaSFTemp.SFTemp.GetSpeedFanTemp(ref numTemp, ref sfTemps);
                }
                if (bSuccessedEn)
                {
                    e.ExThermoName.Clear();
                    e.ExThermoValue.Clear();
                    for (j = 0; j < numTemp; j++)
                    {
                        e.ExThermoName.Add("SpeedFanTemperature(" + j.ToString() + ")");
                        // Raw readings are hundredths of a degree: 4550 becomes 45.5.
                        e.ExThermoValue.Add((double)sfTemps[j] / 100.0);
                    }
                    e.ExThermoCount = numTemp;
                    e.Success = true;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Queries the root\OpenHardwareMonitor WMI namespace in two passes. The first pass covers
        /// CPU hardware and finds each item's temperature sensors through Parent = Identifier. It
        /// skips names already listed and adds Mean and Max entries. The second pass adds every
        /// temperature sensor of all other hardware with no duplicate check. i counts every entry
        /// added, including the summaries, so it always equals the list length.
        /// </summary>
        private static void OpenHardwareMonitorEnum(ExThermoEnumArgs e)
        {
            int i;
            String SoftPath;

            double Mean, tmp, Peak;
            int count;

            i = 0;
            e.ExThermoName.Clear();
            e.ExThermoValue.Clear();
            count = 0;
            Mean = 0.0;
            Peak = 0.0;
            e.Success = false;

            try
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("root\\OpenHardwareMonitor", "SELECT * FROM Hardware WHERE HardwareType = 'CPU'");
                foreach (ManagementObject hwIdentifier in searcher.Get())
                {
                    ManagementObjectSearcher sensorSearcher = new ManagementObjectSearcher("root\\OpenHardwareMonitor", "SELECT * FROM sensor WHERE SensorType = 'Temperature' AND Parent = '" + EscapeWql((string)hwIdentifier["Identifier"]) + "'");

                    foreach (ManagementObject sensor in sensorSearcher.Get())
                    {
                        string temp = (string)hwIdentifier["Name"] + " " + sensor["Name"]?.ToString();
                        if (CheckDupricateString(temp, e, i)){
                            tmp = System.Convert.ToDouble(sensor["Value"]);
                            Mean += tmp;
                            if (tmp > Peak) Peak = tmp;
                            e.ExThermoName.Add(temp);
                            e.ExThermoValue.Add(System.Convert.ToDouble(sensor["Value"]));
                            count++;
                            i++;
                        }
                    }

                    // Mean, Peak and count keep running across CPU items, so the summaries after
                    // each CPU item cover all CPU sensors accepted up to that point. Dividing only
                    // when count is positive avoids a division by zero.
                    if (count > 0)
                    {
                        Mean /= count;
                        e.ExThermoName.Add(hwIdentifier["Name"]?.ToString() + " Core Mean");
                        e.ExThermoValue.Add(Mean);
                        i++;
                        e.ExThermoName.Add(hwIdentifier["Name"]?.ToString() + " Core Max");
                        e.ExThermoValue.Add(Peak);
                        i++;
                    }
                }

                ManagementObjectSearcher searcher2 = new ManagementObjectSearcher("root\\OpenHardwareMonitor", "SELECT * FROM Hardware WHERE HardwareType != 'CPU'");
                foreach (ManagementObject hwIdentifier in searcher2.Get())
                {
                    ManagementObjectSearcher sensorSearcher = new ManagementObjectSearcher("root\\OpenHardwareMonitor", "SELECT * FROM sensor WHERE SensorType = 'Temperature' AND Parent = '" + EscapeWql((string)hwIdentifier["Identifier"]) + "'");

                    foreach (ManagementObject sensor in sensorSearcher.Get())
                    {
                        string temp = (string)hwIdentifier["Name"] + " " + sensor["Name"]?.ToString();
                        e.ExThermoName.Add(temp);
                        e.ExThermoValue.Add(System.Convert.ToDouble(sensor["Value"]));
                        i++;
                    }
                }
                // Any exception in either pass skips the rest, leaving Success false with whatever
                // entries were already added and an unchanged count.
                e.ExThermoCount = i;
                if (i > 0)
                {
                    e.Success = true;
                    OHMStarted = true;
                }
            }
            catch
            {
            }
            // The start attempt is skipped once any read has produced entries or a start has
            // succeeded. Until then every call tries the stored path again, while the
            // choose-executable dialog appears at most once per run.
            if (!OHMStarted)
            {
                try
                {
                    SoftPath = FanduinaSettings.OpenHardwareMonitorPath;
                    Process.Start(SoftPath);
                    OHMStarted = true;
                }
                catch
                {
                    if (!MsgOHMRunShown)
                    {
                        MsgOHMRunShown = true;
                        MessageBox.Show(FanduinaV3CS.Properties.Resources.MsgOHMRun, FanduinaV3CS.Properties.Resources.InformationMessage, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        OpenFileDialog openFileDialog1 = new OpenFileDialog();
                        openFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                        // Show the Dialog.
                        if (openFileDialog1.ShowDialog() == DialogResult.OK)
                        {
                            SoftPath = Path.GetFullPath(openFileDialog1.FileName);
                            try
                            {
                                Process.Start(SoftPath);
                                FanduinaSettings.OpenHardwareMonitorPath = SoftPath;
                                OHMStarted = true;
                            }
                            catch
                            {
                                MessageBox.Show(FanduinaV3CS.Properties.Resources.ErrOHMRun, FanduinaV3CS.Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                        }
                        openFileDialog1.Dispose();
                    }
                }
            }
        }


        /// <summary>
        /// Same two-pass query, duplicate check, summaries and start handling as
        /// OpenHardwareMonitorEnum, against the root\LibreHardwareMonitor namespace with its own
        /// path setting and flags.
        /// </summary>
        private static void LibreHardwareMonitorEnum(ExThermoEnumArgs e)
        {
            int i;
            String SoftPath;

            double Mean, tmp, Peak;
            int count;

            i = 0;
            e.ExThermoName.Clear();
            e.ExThermoValue.Clear();
            count = 0;
            Mean = 0.0;
            Peak = 0.0;
            e.Success = false;

            try
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("root\\LibreHardwareMonitor", "SELECT * FROM Hardware WHERE HardwareType = 'CPU'");
                foreach (ManagementObject hwIdentifier in searcher.Get())
                {
                    ManagementObjectSearcher sensorSearcher = new ManagementObjectSearcher("root\\LibreHardwareMonitor", "SELECT * FROM sensor WHERE SensorType = 'Temperature' AND Parent = '" + EscapeWql((string)hwIdentifier["Identifier"]) + "'");

                    foreach (ManagementObject sensor in sensorSearcher.Get())
                    {
                        string temp = (string)hwIdentifier["Name"] + " " + sensor["Name"]?.ToString();
                        if (CheckDupricateString(temp, e, i))
                        {
                            tmp = System.Convert.ToDouble(sensor["Value"]);
                            Mean += tmp;
                            if (tmp > Peak) Peak = tmp;
                            e.ExThermoName.Add(temp);
                            e.ExThermoValue.Add(System.Convert.ToDouble(sensor["Value"]));
                            count++;
                            i++;
                        }
                    }

                    if (count > 0)
                    {
                        Mean /= count;
                        e.ExThermoName.Add(hwIdentifier["Name"]?.ToString() + " Core Mean");
                        e.ExThermoValue.Add(Mean);
                        i++;
                        e.ExThermoName.Add(hwIdentifier["Name"]?.ToString() + " Core Max");
                        e.ExThermoValue.Add(Peak);
                        i++;
                    }
                }

                ManagementObjectSearcher searcher2 = new ManagementObjectSearcher("root\\LibreHardwareMonitor", "SELECT * FROM Hardware WHERE HardwareType != 'CPU'");
                foreach (ManagementObject hwIdentifier in searcher2.Get())
                {
                    ManagementObjectSearcher sensorSearcher = new ManagementObjectSearcher("root\\LibreHardwareMonitor", "SELECT * FROM sensor WHERE SensorType = 'Temperature' AND Parent = '" + EscapeWql((string)hwIdentifier["Identifier"]) + "'");

                    foreach (ManagementObject sensor in sensorSearcher.Get())
                    {
                        string temp = (string)hwIdentifier["Name"] + " " + sensor["Name"]?.ToString();
                        e.ExThermoName.Add(temp);
                        e.ExThermoValue.Add(System.Convert.ToDouble(sensor["Value"]));
                        i++;
                    }
                }
                e.ExThermoCount = i;
                if (i > 0)
                {
                    e.Success = true;
                    LHMStarted = true;
                }
            }
            catch
            {
            }
            // Skipped once a read has produced entries or a start has succeeded; a failing stored
            // path is tried again on each call.
            if (!LHMStarted)
            {
                try
                {
                    SoftPath = FanduinaSettings.LibreHardwareMonitorPath;
                    Process.Start(SoftPath);
                    LHMStarted = true;
                }
                catch
                {
                    if (!MsgLHMRunShown)
                    {
                        MsgLHMRunShown = true;
                        MessageBox.Show(FanduinaV3CS.Properties.Resources.MsgLHMRun, FanduinaV3CS.Properties.Resources.InformationMessage, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        OpenFileDialog openFileDialog1 = new OpenFileDialog();
                        openFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                        // Show the Dialog.
                        if (openFileDialog1.ShowDialog() == DialogResult.OK)
                        {
                            SoftPath = Path.GetFullPath(openFileDialog1.FileName);
                            try
                            {
                                Process.Start(SoftPath);
                                FanduinaSettings.LibreHardwareMonitorPath = SoftPath;
                                LHMStarted = true;
                            }
                            catch
                            {
                                MessageBox.Show(FanduinaV3CS.Properties.Resources.ErrLHMRun, FanduinaV3CS.Properties.Resources.WarningMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                        }
                        openFileDialog1.Dispose();
                    }
                }
            }
        }



    }
}
