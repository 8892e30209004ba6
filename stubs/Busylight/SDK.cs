// Stand-in for the Busylight SDK (USB status light), written from the calls Rendalor makes.
// No light is attached: the SDK keeps the colour (and pulse) last set, for anyone to read.
namespace Busylight
{
    public class BusylightColor
    {
        public int RedRgbValue { get; private set; }
        public int GreenRgbValue { get; private set; }
        public int BlueRgbValue { get; private set; }
        public static BusylightColor Red => new BusylightColor { RedRgbValue = 100 };
        public static BusylightColor Green => new BusylightColor { GreenRgbValue = 100 };
        public static BusylightColor Yellow => new BusylightColor { RedRgbValue = 100, GreenRgbValue = 100 };
        public static BusylightColor Off => new BusylightColor();
    }

    public class PulseSequence
    {
        public BusylightColor Color { get; set; }
        public int Step1 { get; set; }
        public int Step2 { get; set; }
        public int Step3 { get; set; }
        public int Step4 { get; set; }
        public int Step5 { get; set; }
    }

    public class SDK
    {
        public BusylightColor CurrentColor { get; private set; } = BusylightColor.Off;
        public PulseSequence CurrentPulse { get; private set; }
        public void Light(BusylightColor color) { CurrentColor = color; CurrentPulse = null; }
        public void Pulse(PulseSequence pulse) { CurrentPulse = pulse; CurrentColor = pulse.Color; }
        /// <summary>Lets the light go: it goes off.</summary>
        public void Terminate() { Light(BusylightColor.Off); }
    }
}
