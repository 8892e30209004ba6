// Stand-in for NI-VISA (NationalInstruments.VisaNS): no VISA library and no instrument bus exist here.
// The exception Rendalor.Instrument recognises by full type name; ErrorCode is compared with the timeout status code.
using System;

namespace NationalInstruments.VisaNS
{
    [Serializable]
    public class VisaException : Exception
    {
        public VisaException(VisaStatusCode errorCode, string message) : base(message)
        {
            ErrorCode = (int)errorCode;
        }

        public int ErrorCode { get; }
    }
}
