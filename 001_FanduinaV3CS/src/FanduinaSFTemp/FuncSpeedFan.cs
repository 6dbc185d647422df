using System;
using System.Text;
using System.Runtime.InteropServices;

namespace FanduinaSFTemp
{

	/// <summary>
	/// Pack = 1 with sequential layout makes the fields line up byte for byte with the shared
	/// memory block, so fields must not be reordered or resized.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	internal class SpeedFanValues
	{

		// Version of structure
		public ushort version;

		// Flags
		public ushort flags;

		// Number of dwords in structure
		public int size;

		// Window handle of SpeedFan
		public IntPtr handle;

		// Number of active temperature sensors
		public ushort numTemps;

		// Number of active fans
		public ushort numFans;

		// Number of active voltages
		public ushort numVolts;

		// Temperatures go here.  Value is in Centi-degrees (e.g. 2853 = 28.53 degrees)
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32/*SPEEDFAN_MAX_TEMPS*/ )]
		public int[] temps;

		// Fan speeds go here.  Value is in RPM (e.g. 1245 = 1245 RPMs)
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32/*SPEEDFAN_MAX_FANS*/ )]
		public int[] fans;

		// Voltages go here.  Value is in Centi-voltes (e.g. 925 = 9.25 volts)
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32/*SPEEDFAN_MAX_VOLTAGES*/ )]
		public int[] volts;


		public SpeedFanValues()
		{
			version = 0;
			flags = 0;
			size = 0;
			handle = IntPtr.Zero;
			numTemps = 0;
			numFans = 0;
			numVolts = 0;
			// The arrays are sized to match SizeConst 32 so the object's layout agrees with the
			// marshalled size.
			temps = new int[32];
			fans = new int[32];
			volts = new int[32];

		}

	}

	public class SFTemp
	{
		private const int PROCESS_ALL_ACCESS = 0x1F0000 | 0x100000 | 0x000FFF;
		private const int FILE_MAP_READ = 0x0004;  //SECTION_MAP_READ

		[DllImport("Kernel32.dll", CharSet = CharSet.Auto)]
		internal static extern System.IntPtr OpenFileMapping(int dwDesiredAccess, bool bInheritHandle, System.Text.StringBuilder lpName);

		[DllImport("Kernel32.dll")]
		internal static extern System.IntPtr MapViewOfFile(IntPtr hFileMapping, int dwDesiredAccess, int dwFileOffsetHigh, int dwFileOffsetLow, int dwNumberOfBytesToMap);

		[DllImport("Kernel32.dll")]
		internal static extern bool UnmapViewOfFile(IntPtr map);

		[DllImport("kernel32.dll")]
		internal static extern bool CloseHandle(IntPtr hObject);


		private SFTemp()
		{
		}

		/// <summary>
		/// On success, numTemp is the number of active sensors and sfTemps holds 32 values in
		/// centi-degrees, for example 2853 meaning 28.53 °C. Returns false if the mapping is absent
		/// or the read fails.
		/// </summary>
		public static bool GetSpeedFanTemp(ref int numTemp, ref int[] sfTemps)
		{
			try {

				// The block is opened by name and read-only, so it exists only while the
				// monitoring tool is publishing it.
				StringBuilder sharedMemoryName = new StringBuilder("SFSharedMemory_ALM");
				SpeedFanValues sfValues = new SpeedFanValues();
				IntPtr iHandle = OpenFileMapping(FILE_MAP_READ, false, sharedMemoryName);
				if (iHandle == IntPtr.Zero) {
					return false;
				}
				// Only the size of the structure is mapped, since that is all PtrToStructure
				// reads.
				IntPtr iPmap = MapViewOfFile(iHandle, FILE_MAP_READ, 0, 0, Marshal.SizeOf(typeof(SpeedFanValues)));
				if (iPmap == IntPtr.Zero) {
					CloseHandle(iHandle);
					return false;
				}

				// The data is copied into managed memory before the view is unmapped, so the
				// result stays valid afterwards.
				sfValues = (SpeedFanValues)Marshal.PtrToStructure(iPmap, typeof(SpeedFanValues));

				UnmapViewOfFile(iPmap);
				CloseHandle(iHandle);

				numTemp = sfValues.numTemps;
				sfTemps = sfValues.temps;

				return true;
			} catch {
				return false;
			}
		}

		~SFTemp()
		{
		}

	}

}
