/*
 * Collects named integer codes for measurement modes, power units, trigger sources, slopes and
 * low/high levels.
 */
namespace PowerSensorWrapper
{
	public class rendalorsensorsConstants
	{
		public const int ContinuousMode = 10000;
		
		public const int TimeSlotMode = 20000;
		
		public const int ScopeMode = 30000;
		
		public const int Dbm = 1;
		
		public const int Watts = 4;
		
		public const int Mwatts = 1001;
		
		public const int Uwatts = 1002;
		
		public const int None = 0;
		
		public const int Immediate = 1;
		
		public const int External = 2;
		
		public const int Internal = 3;
		
		public const int SoftwareTrig = 4;
		
		/// <summary>
		/// Codes overlap between groups (1 is also Dbm, Immediate and High), so a value only has
		/// meaning together with the setting it is given to.
		/// </summary>
		public const int Positive = 1;
		
		public const int Negative = 0;
		
		public const int Low = 0;
		
		public const int High = 1;
	}
}
