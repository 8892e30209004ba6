// Stand-in for NI-VISA (NationalInstruments.VisaNS): no VISA library and no instrument bus exist here.
// The service-request event types: Rendalor.Instrument binds a handler taking (Object, Object) and reads EventType.
using System;

namespace NationalInstruments.VisaNS
{
    public delegate void MessageBasedSessionEventHandler(object sender, MessageBasedSessionEventArgs e);

    public class MessageBasedSessionEventArgs : EventArgs
    {
        public MessageBasedSessionEventArgs(MessageBasedSessionEventType eventType)
        {
            EventType = eventType;
        }

        public MessageBasedSessionEventType EventType { get; }
    }
}
