/*
 * Adds helpers for benchtop VNA customer verification tests on top of the shared test base class.
 * It can check whether a folder exists on the instrument by parsing the instrument's directory
 * catalog. It has two ways to format a double to a set number of significant digits. It also
 * overrides how a discrete frequency list is loaded onto the device. That override runs in a fixed
 * order: set start and stop, wait, build the list, move the start frequency if the list begins
 * elsewhere, then send the list.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
using BenchtopVNACommonTestLibrary = Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using DatabaseLibrary = Rendalor.DatabaseLibrary;

namespace Rendalor.TestLibrary.BenchtopVNACustomerVerificationTestLibrary
{
    /// <summary>
    /// The constructor passes its arguments to the base class and also keeps its own copies. The
    /// locale and the reporting calls used below are inherited.
    /// </summary>
    internal class Common : BenchtopVNACommonTestLibrary.Common
    {
        private readonly long[] m_selectedTestID;
        private readonly DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        #region Constructor, Destructor, and Open/Dispose Member Functions

        public Common(long[] selectedTestID, DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        protected override void Dispose(bool isDisposing) { base.Dispose(isDisposing); }

        #endregion
        #region Functions

        #region Protected Functions

        /// <summary>
        /// Returns true only when the last segment of path appears as a directory entry in the
        /// instrument's catalog of the parent folder. A path with no backslash is reported as an
        /// error and returns false.
        /// </summary>
        protected bool DirectoryExists(Rendalor_MS46000x device, string path)
        {
            string folder;
            string dir;
            bool isPresent = false;
            string[] tmpStr = Microsoft.VisualBasic.Strings.Split(path, "\\");
            string[] str;

            // The drive segment of path is never read, so the parent folder is always rebuilt
            // under C:.
            string FPath = "C:";

            if (tmpStr.Length == 1)
            {
                this.ReportError("No Directory was specified, Path supplied was :: " + path);
                return false;
            }

            // Example: "C:\Data\Cal\Kit" splits into four parts. The loop builds "C:\Data" and
            // then "C:\Data\Cal", and folder becomes "Kit". For a path like "D:\Kit" the loop does
            // not run and the catalog of "C:" is searched.
            for (int i = 1; i < (tmpStr.Length - 1); i++)
            {
                FPath = Path.Combine(i == 1 ? FPath + "\\" : FPath, tmpStr[i]);
            }


            folder = tmpStr[tmpStr.Length - 1];
            string directoryList = device.GetDirectoryCatalog(FPath);
            // The catalog text is cut at each "<DIR>" marker, so every piece after the first
            // begins with one directory name.
            str = directoryList.Split(new string[] { "<DIR>" }, StringSplitOptions.RemoveEmptyEntries);

            if (str.Length > 0)
            {
                // Starts at 1 because the text before the first marker is not an entry. Only the
                // first line of each piece is trimmed and compared, case-insensitively, using the
                // base locale.
                for (int i = 1; i < str.Length; i++)
                {
                    dir = str[i].Split(new string[] { "\n" }, StringSplitOptions.RemoveEmptyEntries)[0].Trim();
                    str[i] = dir;
                    if (str[i].ToUpper(locale) == folder.ToUpper(locale))
                    {
                        isPresent = true;
                        break;
                    }
                }
            }

            return isPresent;
        }

        /// <summary>
        /// Rounds to the given significant digits by scaling the value into [0.1, 1), rounding, and
        /// scaling back. Zero gives "0." followed by digits zeros, for example "0.000" for 3
        /// digits.
        /// </summary>
        protected string SetSignificantDigitsLogMethod(double data, int digits)
        {
            double roundedData = 0;

            if (data == 0)
                return roundedData.ToString("0.".PadRight(digits + 2, '0'), locale);
            
            // Example with 0.012345 and 3 digits: loc_size is -1 and rounder is 0.1. The scaled
            // 0.12345 rounds to 0.123, giving 0.0123. The else branch rounds to 4 decimals, and
            // the output is "0.0123".
            double loc_size = Math.Floor(Math.Log10(Math.Abs(data))) + 1;
            double rounder = Math.Pow(10, loc_size);
            roundedData = rounder * Math.Round(data / rounder, digits, MidpointRounding.AwayFromZero);
            if ((int) loc_size >= digits)
            {
                roundedData = Math.Round(roundedData, 0, MidpointRounding.AwayFromZero);
            }
            else
            {
                roundedData = Math.Round(roundedData, digits - (int) loc_size, MidpointRounding.AwayFromZero);
            }
            // Recomputed because rounding can carry into a new digit. For example, 9996 at 3
            // digits becomes 10000, so loc_size goes from 4 to 5.
            loc_size = Math.Floor(Math.Log10(Math.Abs(roundedData))) + 1;
            var decimalPoints = digits - (int) loc_size;
            // When the value has more integer digits than digits (1230 gives -1), the pad width is
            // clamped, the format stays "0.", and no fractional digits are shown.
            return roundedData.ToString("0.".PadRight(Math.Max(0, decimalPoints + 2), '0'), locale);
        }

        /// <summary>
        /// Same rounding as the overload above, but it also hands back the decimal count it used.
        /// Zero reports digits.
        /// </summary>
        protected string SetSignificantDigitsLogMethod(double data, int digits, ref int noOfDecimalPlaces)
        {
            double roundedData = 0;

            if (data == 0)
            {
                noOfDecimalPlaces = digits;
                return roundedData.ToString("0.".PadRight(digits + 2, '0'), locale);
            }

            double loc_size = Math.Floor(Math.Log10(Math.Abs(data))) + 1;
            double rounder = Math.Pow(10, loc_size);
            roundedData = rounder * Math.Round(data / rounder, digits, MidpointRounding.AwayFromZero);
            if ((int)loc_size >= digits)
            {
                roundedData = Math.Round(roundedData, 0, MidpointRounding.AwayFromZero);
            }
            else
            {
                roundedData = Math.Round(roundedData, digits - (int) loc_size, MidpointRounding.AwayFromZero);
            }
            loc_size = Math.Floor(Math.Log10(Math.Abs(roundedData))) + 1;
            // Not clamped, so this can be negative. For example, 1234.567 at 3 digits reports -1,
            // while the format string is still clamped.
            noOfDecimalPlaces = digits - (int)loc_size;
            return roundedData.ToString("0.".PadRight(Math.Max(0, noOfDecimalPlaces + 2), '0'), locale);
        }

        /// <summary>
        /// Rounds with the "G" format, expands the result to plain decimal notation, then pads with
        /// zeros to the requested significant digits. Both the format and the parse use the current
        /// culture. Example: 0.5 at 3 digits gives "0.5" after trimming. Its digits without the
        /// point and leading zeros are "5", so two zeros are appended, giving "0.500".
        /// </summary>
        protected string SetSignificantDigitsStringFormatMethod(double value, int significant_digits)
        {
            string format_string = "{0:G" + significant_digits.ToString() + "}";
            string pretty_string = String.Format(format_string, value);

            string large_string = Convert.ToDouble(pretty_string).ToString("F99");
            large_string = large_string.TrimEnd('0');

            string stripped_string = large_string.Replace(".", "");
            stripped_string = stripped_string.TrimStart('0');

            // A whole number trimmed to "5." is padded to "5.00". A value such as 1230 at 3 digits
            // already has enough digits, so only the dangling point is removed.
            if (significant_digits > stripped_string.Length)
                large_string += new string('0', significant_digits - stripped_string.Length);

            else if (significant_digits < large_string.Length)
                if (large_string.EndsWith("."))
                    large_string = large_string.Substring(0, large_string.Length - 1);

            return large_string;
        }

        /// <summary>
        /// The order matters. Start and stop are set first, with a fixed wait for the device. The
        /// list is then built from the spec table, the device start is corrected, and the list is
        /// sent.
        /// </summary>
        protected override void SetDUTDiscreteFrequencyListFilterLow(Rendalor_MS46000x device,
            DataRow basicSettings, DataTable discreteList, decimal startFrequency, decimal stopFrequency,
            int channel, int sweepPointsCountExpected, string freqParamKey)
        {
            SetDUTStartStopFrequenciesDataPoints(device, basicSettings, startFrequency, stopFrequency, channel, 0);

            ReportActivity("Waiting for DUT to finish setting start and stop frequencies...");
            Thread.Sleep(20000);

            ReportActivity("Setting up discrete frequency table on DUT...");
            // The range is passed multiplied by 1000000, and the returned list is compared and
            // sent as MHz. sweepPointsCountExpected is passed by ref, so the count logged and sent
            // is whatever this call leaves in it.
            var freqList = GetSpecDataTableFrequencyListMHzFilterLow(discreteList, startFrequency * 1000000,
                stopFrequency * 1000000, ref sweepPointsCountExpected);

            // If the first listed point differs from the requested start, the device start is
            // moved to it, converted from MHz to Hz.
            if (startFrequency != freqList[0])
            {
                this.ReportActivity("Resetting DUT start frequency to " + freqList[0] + " MHz...");
                device.SetStartFreq(freqList[0] * 1000000, Rendalor.Instrument.InstrumentObject.FrequencyUnit.Hz);
                System.Threading.Thread.Sleep(1000);
            }
            this.ReportActivity("Number of points in freq list: " + freqList.Count() + ", points expected: " +
                                sweepPointsCountExpected);

            device.SetDiscreteFrequencyListMHz(freqList, sweepPointsCountExpected, 20000);
        }

        #endregion

        #endregion
    }
}
