/*
 * Extends the shared benchtop VNA test base with two helpers that report progress through the
 * inherited ReportActivity. One finds the device under test's product record through the inherited
 * database adapter and checks whether a given option appears in that product's comma-separated
 * option list. The other polls an MS46000x instrument until its sweep averaging fill count reaches
 * the averaging factor, and gives up after a bounded number of polls.
 */
using System;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public class Common : Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.Common
    {
        /// <summary>
        /// Test prompt numbers (1-based, in the test's setup order in the database) passed to ShowTestPrompt.
        /// </summary>
        protected enum VNAWarningDialogType : uint
        {
            ShowDynamicRangeConnection = 1
        }

        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        /// <summary>
        /// Hands the same three arguments to the base constructor and also keeps its own copies.
        /// </summary>
        public Common(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        protected bool IsDBaseOptionPresent(string optionToCheck)
        {
            ReportActivity("Reading DUT Options in the database...");
            long product_id = 0;
            string options = string.Empty;
            System.Collections.Generic.List<string> optionsAsAList;
            bool optionIsPresent = false;

            // The lookup's return value is checked first, then the ID: zero means no matching
            // record was found, and any negative ID is rejected as invalid.
            if (!adapter.GetProductID(ref product_id, devInfo.SerialNumber, devInfo.ModelNumber, productStatus))
            {
                throw new System.Data.DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");
            }
            if (product_id == 0)
            {
                throw new System.Data.DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber);
            }
            if (product_id < 1)
            {
                throw new System.Data.DataException("Invalid Product ID " + product_id);
            }
            if (!adapter.GetOptionsFromProdId(ref options, ref productStatus, Convert.ToString(product_id)))
            {
                throw new System.Data.DataException("Failed to get options for Product ID " + product_id);
            }

            // A limit of -1 keeps every substring, so "A, B" yields "A" and " B"; an empty options
            // string gives a single empty entry.
            optionsAsAList = new System.Collections.Generic.List<string>(Strings.Split(options, ",", -1, CompareMethod.Binary));

            foreach (var option in optionsAsAList)
            {
                // Only the database entry is trimmed and upper-cased, so optionToCheck must
                // already be upper-case with no spaces to match.
                if (option.Trim().ToUpper(locale) == optionToCheck)
                {
                    optionIsPresent = true;
                    break;
                }
            }

            return optionIsPresent;
        }

        public bool WaitForAvergingCounterToFill(Rendalor_MS46000x device)
        {
            System.Threading.Thread.Sleep(1000); // Always delay some time initially to let averaging factor update if it is being changed.
            // Now get high averaging factor

            int avgingCounter = device.GetAverageCount(1);
            int avgCount = 0;
            int count = 0;

            ReportActivity("wait for Sweep-By-Sweep average count to reach " + avgingCounter.ToString());

            // Wait now for fill count to reach high averaging factor
            while (avgCount < avgingCounter)
            {
                avgCount = device.GetAverageFillCount(1);
                System.Threading.Thread.Sleep(250);
                count++;
                // The limit is 1001 polls with 250 ms sleeps, about 250 seconds plus the initial
                // second, before the method returns false.
                if (count > 1000) // Sanity check just in Case NOT to Stop in while loop 
                {
                    return false;
                }
            }

            ReportActivity("wait for Sweep-By-Sweep average fill counter reached " + avgCount.ToString());
            return true;
        }
    }
}
