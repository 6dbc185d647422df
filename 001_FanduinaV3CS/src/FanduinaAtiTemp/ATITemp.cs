using System;
using System.Runtime.InteropServices;

namespace FanduinaAtiTemp
{
	/// <summary>
	/// ATI/AMD GPU temperature through AMD's display library (ADL, atiadlxx.dll). Every method
	/// returns ADL's status: 0 (ADL_OK) on success.
	/// </summary>
	public static class ATITemp
	{
		private const int ADL_OK = 0;

		// ADL allocates its buffers through this callback.
		private delegate IntPtr ADL_Main_Memory_Alloc(int size);

		[StructLayout(LayoutKind.Sequential)]
		private struct ADLTemperature
		{
			public int iSize;
			// Millidegrees Celsius
			public int iTemperature;
		}

		[DllImport("atiadlxx.dll")]
		private static extern int ADL_Main_Control_Create(ADL_Main_Memory_Alloc callback, int iEnumConnectedAdapters);

		[DllImport("atiadlxx.dll")]
		private static extern int ADL_Main_Control_Destroy();

		[DllImport("atiadlxx.dll")]
		private static extern int ADL_Adapter_NumberOfAdapters_Get(ref int lpNumAdapters);

		[DllImport("atiadlxx.dll")]
		private static extern int ADL_Adapter_Active_Get(int iAdapterIndex, ref int lpStatus);

		[DllImport("atiadlxx.dll")]
		private static extern int ADL_Overdrive5_Temperature_Get(int iAdapterIndex, int iThermalControllerIndex, ref ADLTemperature lpTemperature);

		private static readonly ADL_Main_Memory_Alloc memoryAlloc = Marshal.AllocCoTaskMem;

		/// <summary>
		/// Starts ADL and gives the index of the first active adapter in deviceNum.
		/// </summary>
		public static int init(ref int deviceNum)
		{
			int status = ADL_Main_Control_Create(memoryAlloc, 1);
			if (status != ADL_OK)
			{
				return status;
			}
			int count = 0;
			status = ADL_Adapter_NumberOfAdapters_Get(ref count);
			for (int i = 0; status == ADL_OK && i < count; i++)
			{
				int active = 0;
				if (ADL_Adapter_Active_Get(i, ref active) == ADL_OK && active != 0)
				{
					deviceNum = i;
					return ADL_OK;
				}
			}
			ADL_Main_Control_Destroy();
			return status == ADL_OK ? -1 : status;
		}

		/// <summary>
		/// The adapter's temperature in whole degrees Celsius.
		/// </summary>
		public static int GetTemperature(int deviceNum, ref int temperature)
		{
			ADLTemperature adlTemperature = new ADLTemperature();
			adlTemperature.iSize = Marshal.SizeOf(typeof(ADLTemperature));
			int status = ADL_Overdrive5_Temperature_Get(deviceNum, 0, ref adlTemperature);
			if (status == ADL_OK)
			{
				temperature = adlTemperature.iTemperature / 1000;
			}
			return status;
		}

		public static int deinit()
		{
			return ADL_Main_Control_Destroy();
		}
	}
}
