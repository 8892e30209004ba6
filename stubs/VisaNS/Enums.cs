// Stand-in for NI-VISA (NationalInstruments.VisaNS): no VISA library and no instrument bus exist here.
// Enum types that Rendalor.Instrument names by reflection. Names and values are taken from Rendalor.Instrument's own
// enums (AttributeType.vb, VisaStatusCode.vb, AccessModes.vb, IOProtocol.vb, StatusByteFlags.vb and the
// enums in RendalorMessageBasedSession.vb), which Rendalor.Instrument converts by value or matches by member name.
namespace NationalInstruments.VisaNS
{
    public enum AttributeType
    {
        SuppresEndEn = 0x3FFF0036
    }

    public enum MessageBasedSessionEventType
    {
        AllEnabledEvents = 0x3FFF7FFF,
        Custom = -1,
        ServiceRequest = 0x3FFF200B
    }

    public enum EventMechanism
    {
        Queue = 1,
        Handler = 2
    }

    public enum VisaStatusCode
    {
        ErrorNonsupportedAttribute = unchecked((int)0xBFFF001D),
        ErrorNonsupportedAttributeState = unchecked((int)0xBFFF001E),
        ErrorSystemError = unchecked((int)0xBFFF0000),
        ErrorTimeout = unchecked((int)0xBFFF0015),
        Success = 0,
        SuccessTerminationCharacterRead = 0x3FFF0005,
        SuccessMaxCountRead = 0x3FFF0006
    }

    public enum AccessModes
    {
        NoLock = 0,
        SharedLock = 2,
        LoadConfig = 4
    }

    public enum IOProtocol : short
    {
        Normal = 1
    }

    [System.Flags]
    public enum StatusByteFlags : short
    {
        MessageAvailable = 0x10,
        EventStatusRegister = 0x20,
        RequestingService = 0x40
    }
}
