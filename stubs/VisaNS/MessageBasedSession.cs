// Stand-in for NI-VISA (NationalInstruments.VisaNS): no VISA library and no instrument bus exist here.
// A message-based session to a resource named in the stand-in's setting (see ResourceManager.cs) talks
// plain text over TCP to the host:port given for it. The stand-in's bus carries no END line, so the
// termination character byte marks a message's end: a read ends there with Success (with SuppresEndEn 1
// only if TerminationCharacterEnabled, then with SuccessTerminationCharacterRead), at the requested count
// with SuccessMaxCountRead, or times out. The status byte reports MessageAvailable while reply
// bytes wait, and with the ServiceRequest event enabled that raises the event, as *SRE 16 would on GPIB.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace NationalInstruments.VisaNS
{
    /// <summary>
    /// Holds one TCP connection opened at construction and a pending buffer of received bytes that
    /// reads, ReadStatusByte and the service-request poll share under one lock.
    /// </summary>
    public class MessageBasedSession : IDisposable
    {
        private readonly string _resourceName;
        private readonly TcpClient _client;
        private readonly List<byte> _pending = new List<byte>();
        private readonly Dictionary<AttributeType, int> _attributes = new Dictionary<AttributeType, int>();
        private readonly object _lock = new object();
        private Timer _srqTimer;
        private bool _srqRaised;

        public MessageBasedSession(string resourceName)
        {
            string target;
            if (!ResourceManager.Resources().TryGetValue(resourceName, out target))
                throw new VisaException(VisaStatusCode.ErrorSystemError, "Resource '" + resourceName + "' is not known to this VISA stand-in.");
            int colon = target.LastIndexOf(':');
            _resourceName = resourceName;
            _client = new TcpClient(target.Substring(0, colon), int.Parse(target.Substring(colon + 1)));
            _client.NoDelay = true;
            LastStatus = VisaStatusCode.Success;
        }

        public event MessageBasedSessionEventHandler ServiceRequest;

        public VisaStatusCode LastStatus { get; private set; }
        public bool SynchronizeCallbacks { get; set; }
        public int DefaultBufferSize { get; set; } = 4096;
        public bool TerminationCharacterEnabled { get; set; }
        public int Timeout { get; set; } = 2000;
        public byte TerminationCharacter { get; set; } = 0x0A;
        public bool SendEndEnabled { get; set; } = true;
        public IOProtocol IOProtocol { get; set; } = IOProtocol.Normal;
        /// <summary>
        /// Always NoLock here, whereas NI-VISA reports the session's actual lock state.
        /// </summary>
        public AccessModes ResourceLockState => AccessModes.NoLock;

        /// <summary>
        /// Every attribute is accepted with Success here; NI-VISA hands it to the driver, which can
        /// reject an unsupported one.
        /// </summary>
        public void SetAttributeInt32(AttributeType attribute, int value) { _attributes[attribute] = value; LastStatus = VisaStatusCode.Success; }

        public int GetAttributeInt32(AttributeType attribute)
        {
            int value;
            _attributes.TryGetValue(attribute, out value);
            LastStatus = VisaStatusCode.Success;
            return value;
        }

        public void Write(string data) { Write(Encoding.ASCII.GetBytes(data)); }

        public void Write(byte[] data)
        {
            _client.GetStream().Write(data, 0, data.Length);
            LastStatus = VisaStatusCode.Success;
        }

        public IAsyncResult BeginWrite(byte[] buffer, int offset, int count)
        {
            var part = new byte[count];
            Array.Copy(buffer, offset, part, 0, count);
            return Task.Run(() => Write(part));
        }

        public void EndWrite(IAsyncResult result) { ((Task)result).GetAwaiter().GetResult(); }

        public byte[] ReadByteArray() { return ReadByteArray(DefaultBufferSize); }

        public byte[] ReadByteArray(int countToRead)
        {
            bool endHonoured = GetAttributeInt32(AttributeType.SuppresEndEn) == 0;
            bool endsAtTermChar = TerminationCharacterEnabled || endHonoured;
            var watch = Stopwatch.StartNew();
            while (true)
            {
                lock (_lock)
                {
                    int end = endsAtTermChar ? _pending.IndexOf(TerminationCharacter) : -1;
                    if (end >= 0 && end < countToRead)
                        return Take(end + 1, endHonoured ? VisaStatusCode.Success : VisaStatusCode.SuccessTerminationCharacterRead);
                    if (_pending.Count >= countToRead)
                        return Take(countToRead, VisaStatusCode.SuccessMaxCountRead);
                }
                long left = Timeout < 0 ? int.MaxValue : Timeout - watch.ElapsedMilliseconds;
                if (left <= 0 || !Receive((int)Math.Min(left, int.MaxValue)))
                {
                    LastStatus = VisaStatusCode.ErrorTimeout;
                    throw new VisaException(VisaStatusCode.ErrorTimeout, "Timeout reading from " + _resourceName + ".");
                }
            }
        }

        public string ReadString() { return Encoding.ASCII.GetString(ReadByteArray()); }

        public string Query(string data) { Write(data); return ReadString(); }

        public byte[] Query(byte[] data) { Write(data); return ReadByteArray(); }

        /// <summary>Discards the reply bytes received so far.</summary>
        public void Clear()
        {
            // Nothing is sent to the instrument here, whereas NI-VISA's Clear performs a device
            // clear on it.
            lock (_lock)
            {
                while (_client.Available > 0) Receive(0);
                _pending.Clear();
                _srqRaised = false;
            }
            LastStatus = VisaStatusCode.Success;
        }

        /// <summary>
        /// Built from the local buffer here instead of a serial poll of the instrument as in
        /// NI-VISA, so EventStatusRegister is never set.
        /// </summary>
        public StatusByteFlags ReadStatusByte()
        {
            lock (_lock)
            {
                if (_client.Available > 0) Receive(0);
                LastStatus = VisaStatusCode.Success;
                if (_pending.Count == 0) return 0;
                return StatusByteFlags.MessageAvailable | (_srqTimer != null ? StatusByteFlags.RequestingService : 0);
            }
        }

        /// <summary>
        /// Only ServiceRequest with Handler does anything here; other events and the Queue
        /// mechanism report Success but are never delivered, unlike NI-VISA.
        /// </summary>
        public void EnableEvent(MessageBasedSessionEventType eventType, EventMechanism mechanism)
        {
            if (eventType == MessageBasedSessionEventType.ServiceRequest && mechanism == EventMechanism.Handler && _srqTimer == null)
                _srqTimer = new Timer(_ => PollServiceRequest(), null, 0, 10);
            LastStatus = VisaStatusCode.Success;
        }

        public void DisableEvent(MessageBasedSessionEventType eventType, EventMechanism mechanism)
        {
            if (eventType == MessageBasedSessionEventType.ServiceRequest && mechanism == EventMechanism.Handler)
                StopServiceRequest();
            LastStatus = VisaStatusCode.Success;
        }

        public void Dispose()
        {
            lock (_lock)
            {
                StopServiceRequest();
                _client.Close();
            }
        }

        /// <summary>Under the lock, so a tick already queued sees no timer and leaves the socket alone.</summary>
        private void StopServiceRequest()
        {
            lock (_lock)
            {
                _srqTimer?.Dispose();
                _srqTimer = null;
                _srqRaised = false;
            }
        }

        /// <summary>Raises ServiceRequest once for each reply that starts to wait.</summary>
        private void PollServiceRequest()
        {
            lock (_lock)
            {
                if (_srqRaised || _srqTimer == null || (_pending.Count == 0 && _client.Available == 0)) return;
                _srqRaised = true;
            }
            try
            {
                ServiceRequest?.Invoke(this, new MessageBasedSessionEventArgs(MessageBasedSessionEventType.ServiceRequest));
            }
            catch (Exception ex)
            {
                Trace.WriteLine("VISA stand-in: service request handler failed: " + ex.Message);
            }
        }

        /// <summary>Waits up to waitMs for bytes and adds them to the pending reply; False when none came.</summary>
        private bool Receive(int waitMs)
        {
            Socket socket = _client.Client;
            if (!socket.Poll(waitMs * 1000L > int.MaxValue ? -1 : waitMs * 1000, SelectMode.SelectRead))
                return false;
            var buffer = new byte[Math.Max(socket.Available, 1)];
            int read = socket.Receive(buffer);
            if (read == 0)
                throw new VisaException(VisaStatusCode.ErrorSystemError, _resourceName + " closed the connection.");
            lock (_lock)
            {
                for (int i = 0; i < read; i++) _pending.Add(buffer[i]);
            }
            return true;
        }

        private byte[] Take(int count, VisaStatusCode status)
        {
            byte[] data = _pending.GetRange(0, count).ToArray();
            _pending.RemoveRange(0, count);
            if (_pending.Count == 0) _srqRaised = false;
            LastStatus = status;
            return data;
        }
    }
}
