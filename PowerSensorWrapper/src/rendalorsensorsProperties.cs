/*
 * Gives each configurable or readable item a fixed integer identifier, so callers can name an item
 * by enum member and pass its numeric value wherever an integer property code is expected. All
 * values are distinct, so converting an integer back yields at most one member.
 */
namespace PowerSensorWrapper
{
	public enum rendalorsensorsProperties
	{
		/// <summary>
		/// Members are not declared in numeric order, so iterating or sorting by value gives a
		/// different sequence than the list.
		/// </summary>
		RangeCheck = 1050002,
		
		QueryInstrumentStatus = 1050003,
		
		Cache = 1050004,
		
		Simulate = 1050005,
		
		RecordCoercions = 1050006,
		
		InterchangeCheck = 1050021,
		
		SpecificDriverDescription = 1050514,
		
		SpecificDriverPrefix = 1050302,
		
		SpecificDriverVendor = 1050513,
		
		SpecificDriverRevision = 1050551,
		
		SpecificDriverClassSpecMajorVersion = 1050515,
		
		SpecificDriverClassSpecMinorVersion = 1050516,
		
		SupportedInstrumentModels = 1050327,
		
		GroupCapabilities = 1050401,
		
		InstrumentManufacturer = 1050511,
		
		InstrumentModel = 1050512,
		
		InstrumentFirmwareRevision = 1050510,
		
		LogicalName = 1050305,
		
		IoResourceDescriptor = 1050304,
		
		DriverSetup = 1050007,
		
		/// <summary>
		/// From here the items fall into two ranges, 1150xxx and 1250xxx, interleaved rather than
		/// grouped: ApertureTime is 1150004 while CorrectionFrequency is 1250004.
		/// </summary>
		ApertureTime = 1150004,
		
		ApertureTimeMode = 1150003,
		
		CorrectionFrequency = 1250004,
		
		Offset = 1250005,
		
		RangeAutoEnabled = 1250002,
		
		Units = 1250001,
		
		RangeLower = 1250101,
		
		RangeUpper = 1250102,
		
		TriggerSource = 1250201,
		
		TriggerDelayEnabled = 1150121,
		
		TriggerDelay = 1150120,
		
		TriggerNoiseImmunityEnabled = 1150123,
		
		TriggerNoiseImmunity = 1150122,
		
		InternalTriggerEventSource = 1250251,
		
		InternalTriggerSlope = 1250253,
		
		InternalTriggerLevel = 1250252,
		
		ExternalTriggerEventSource = 1150106,
		
		ExternalTriggerSlope = 1150107,
		
		DutyCycleCorrectionEnabled = 1250401,
		
		DutyCycleCorrection = 1250402,
		
		AveragingAutoEnabled = 1250003,
		
		AveragingAutoResolution = 1150007,
		
		AveragingAutoSource = 1150008,
		
		AveragingCount = 1250301,
		
		TimeSlotCount = 1150200,
		
		TimeSlotWidth = 1150201,
		
		TimeSlotExclusionEnabled = 1150204,
		
		TimeSlotExclusionStart = 1150202,
		
		TimeSlotExclusionEnd = 1150203,
		
		/// <summary>
		/// Scope gate settings use 1150302 to 1150304, fence settings 1150305 to 1150307 and gate
		/// readings 1150320 to 1150323.
		/// </summary>
		ScopeRecordLength = 1150300,
		
		ScopeRecordPoints = 1150301,
		
		ScopeGateEnabled = 1150304,
		
		ScopeGateStart = 1150302,
		
		ScopeGateEnd = 1150303,
		
		ScopeFenceEnabled = 1150307,
		
		ScopeFenceStart = 1150305,
		
		ScopeFenceEnd = 1150306,
		
		ScopeGateAveragePower = 1150320,
		
		ScopeGatePeakPower = 1150321,
		
		ScopeGateMinimumPower = 1150322,
		
		ScopeGateCrestFactor = 1150323,
		
		ExternalCalibrationDate = 1150005,
		
		InstrumentSerialNumber = 1150002,
	}
}
