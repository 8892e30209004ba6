/*
 * Reads characterization data for one asset from the database opened by the base Transaction and
 * answers lookups on it. LookupModel runs its own query for the model number. LookupAllValues,
 * LookupAllSourceCalValues and LookupValue share one cached table of the asset's characterization
 * rows in ascending frequency order; whichever of them runs first loads it, and it is never
 * reloaded. LookupValue returns a column's value at a frequency, interpolating linearly between
 * neighbouring rows. FindEquipmentAddress does not touch the database; it picks an interface type
 * and address from a dictionary the caller supplies.
 */
using System;
using Microsoft.VisualBasic;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using Rendalor.DatabaseLibrary;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using Rendalor.Instrument;
using System.Globalization;
using Rendalor.Instrument.SignalGenerator;
using System.Collections;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// CharacterizationHelper
    /// </summary>
    public class CharacterizationHelper : Transaction
    {
        /// <summary>
        /// Rows of the joined CharData, CharDataInfo and Assets tables for this asset, sorted by
        /// Frequency. It is null until the first lookup that needs it fills it, and every later
        /// lookup reuses the same rows.
        /// </summary>
        private DataTable assetData;                 // Asset (Characterization) data table.
        /// <summary>
        /// Asset number that every query filters on, quoted through EscapeSql.
        /// </summary>
        private readonly string assetNum;                 // Asset number.
        /// <summary>
        /// Invariant culture used when writing a frequency into a DataTable filter, so the decimal
        /// separator is always a period, as the filter syntax expects.
        /// </summary>
        private readonly CultureInfo locale = CultureInfo.InvariantCulture;
        /// <summary>
        /// Sentinel codes; of these, only EXCEPTION is used here, cast to decimal as -3 by
        /// LookupValue when an error is caught.
        /// </summary>
        private enum ReturnCode : int
        {
            FAIL = 0,                   // Failed
            PASS = -1,                  // Passed
            ABORT = -2,                 // Aborted
            EXCEPTION = -3              // Exception occurred
        }

        /// <summary>
        /// CharacterizationHelper(String, String)
        /// </summary>
        /// <param name="characterizationFileName">Characterization file name.</param>
        /// <param name="assetNumber">Asset number.</param>
        public CharacterizationHelper(string characterizationFileName, string assetNumber) : base(characterizationFileName)
        {
            // The file name goes to the base Transaction, whose QueryRecordFromTable runs every
            // query in this class.
            assetNum = assetNumber;
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL string literal; for
        /// example O'Neil becomes O''Neil. A null value is returned as null.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// LookupModel
        /// </summary>
        /// <returns>Equipment model.</returns>
        public string LookupModel()
        {
            DataTable assetInfo_tbl;                                           // Asset info data table.
            // Expects the asset number to match at least one Assets row, because the result is
            // read from row 0, column 0 without a count check; with several matches the first
            // returned row wins.
            string SQL_assetInfo = "SELECT ModelNumber FROM Assets " + "WHERE AssetNumber='" + EscapeSql(assetNum) + "'";  // SQL query string

            assetInfo_tbl = new DataTable();
            QueryRecordFromTable(ref assetInfo_tbl, SQL_assetInfo, CommandBehavior.Default);    // Execute SQL

            return assetInfo_tbl.Rows[0][0].ToString();
        }


        /// <summary>
        /// LookupAllValues
        /// </summary>
        /// <param name="stepAttnUncList">Output list of frequency, magnitude and calibration factor values.</param>
        /// <returns>TRUE Function successful, otherwise FALSE.</returns>
        public bool LookupAllValues(ref List<string[]> stepAttnUncList)
        {
            //1 ' Variable Declaration
            string SQL_assetInfo;                                             //4 ' String to contain SQL
            string[] valuesArray = null;

            //6 ' Main subroutine body

            try
            {
                //7 ' If necessary, load the asset info from the database
                if (assetData == null)
                {
                    //8 ' Configure a SQL query for all the data in this asset #, in frequency order
                    SQL_assetInfo = "SELECT * FROM CharData INNER JOIN " + "(CharDataInfo INNER JOIN Assets ON CharDataInfo.AssetID=Assets.AssetID) " + "ON CharData.InfoID=CharDataInfo.InfoID WHERE AssetNumber='" + EscapeSql(assetNum) + "' ORDER BY Frequency ASC";

                    // Loaded only once per instance; later calls from any lookup method reuse this
                    // table even if the database has changed since.
                    assetData = new DataTable();
                    QueryRecordFromTable(ref assetData, SQL_assetInfo, CommandBehavior.Default);
                }

                // Rows are appended to the caller's list, which is not cleared first, so calling
                // twice with the same list duplicates the entries. Each entry is a new
                // three-string array of Frequency, Magnitude and CalibrationFactor, in ascending
                // frequency order.
                foreach (DataRow temp in assetData.Rows)
                {
                    valuesArray = new string[3];
                    valuesArray[0] = temp["Frequency"].ToString();
                    valuesArray[1] = temp["Magnitude"].ToString();
                    valuesArray[2] = temp["CalibrationFactor"].ToString();
                    stepAttnUncList.Add(valuesArray);
                }
            }

            //21 ' Catch a Microsoft system DivideByZero error
            catch (DivideByZeroException divByZero_ex)
            {
                MessageBox.Show("DivideByZeroException!" + Environment.NewLine + Environment.NewLine + "(Error: " + divByZero_ex.Message + ")", "DivideByZero Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            //27 ' Catch any other errors
            catch (Exception ex)
            {
                // Any failure, such as a null output list or a missing column, is shown in a modal
                // dialog and reported as false; entries added before the failure stay in the list.
                MessageBox.Show("(Error: " + ex.Message + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            //43 ' Return success
            return true;
        }

        /// <summary>
        /// Same as LookupAllValues, but each appended entry holds five strings: Frequency,
        /// Magnitude, EffectiveEfficiency, CalibrationFactor and Phase. It shares the cached asset
        /// table, so it loads the data only if no other lookup has done so already.
        /// </summary>
        public bool LookupAllSourceCalValues(ref List<string[]> sourceCalValuesList)
        {
            //1 ' Variable Declaration
            string SQL_assetInfo;                                             //4 ' String to contain SQL
            string[] valuesArray = null;

            //6 ' Main subroutine body

            try
            {
                //7 ' If necessary, load the asset info from the database
                if (assetData == null)
                {
                    //8 ' Configure a SQL query for all the data in this asset #, in frequency order
                    SQL_assetInfo = "SELECT * FROM CharData INNER JOIN " + "(CharDataInfo INNER JOIN Assets ON CharDataInfo.AssetID=Assets.AssetID) " + "ON CharData.InfoID=CharDataInfo.InfoID WHERE AssetNumber='" + EscapeSql(assetNum) + "' ORDER BY Frequency ASC";

                    assetData = new DataTable();
                    QueryRecordFromTable(ref assetData, SQL_assetInfo, CommandBehavior.Default);
                }

                foreach (DataRow temp in assetData.Rows)
                {
                    valuesArray = new string[5];
                    valuesArray[0] = temp["Frequency"].ToString();
                    valuesArray[1] = temp["Magnitude"].ToString();
                    valuesArray[2] = temp["EffectiveEfficiency"].ToString();
                    valuesArray[3] = temp["CalibrationFactor"].ToString();
                    valuesArray[4] = temp["Phase"].ToString();
                    sourceCalValuesList.Add(valuesArray);
                }
            }

            //21 ' Catch a Microsoft system DivideByZero error
            catch (DivideByZeroException divByZero_ex)
            {
                MessageBox.Show("DivideByZeroException!" + Environment.NewLine + Environment.NewLine + "(Error: " + divByZero_ex.Message.ToString() + ")", "DivideByZero Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            //27 ' Catch any other errors
            catch (Exception ex)
            {
                MessageBox.Show("(Error: " + ex.Message.ToString() + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            //43 ' Return success
            return true;
        }


        /// <summary>
        /// LookupValue(String, Decimal)
        /// </summary>
        /// <param name="columnName">Column name to use for the lookup.</param>
        /// <param name="frequency">Frequency.</param>
        /// <returns>Value for the frequency, or -3 if error.</returns>
        public decimal LookupValue(string columnName, decimal frequency)
        {
            // Stays -1 when the asset table has no rows, since the search loop then never runs.
            decimal value = new decimal(-1);

            string SQL_assetInfo;
            DataRow[] selectedData;
            decimal F1;
            decimal deltaF;

            int i;

            decimal F2;
            decimal Y1;
            decimal Y2;
            decimal deltaYinF;

            try
            {
                if (assetData == null)
                {
                    SQL_assetInfo = "SELECT * FROM CharData INNER JOIN " + "(CharDataInfo INNER JOIN Assets ON CharDataInfo.AssetID=Assets.AssetID) " + "ON CharData.InfoID=CharDataInfo.InfoID WHERE AssetNumber='" + EscapeSql(assetNum) + "' ORDER BY Frequency ASC";
                    assetData = new DataTable();
                    QueryRecordFromTable(ref assetData, SQL_assetInfo, CommandBehavior.Default);
                }
                // An exact frequency match is tried first; DataTable.Select converts the quoted
                // text to the column type, and the first matching row supplies the value.
                selectedData = assetData.Select("Frequency='" + frequency.ToString(locale) + "'");
                if (selectedData.Length == 0)
                {
                    // Without an exact match, the rows are walked in ascending frequency until the
                    // first one above the requested frequency. Below the first row, the first
                    // row's value is used; above the last row, the last row's value is used; in
                    // between, the value is interpolated linearly. Example: rows (100, 2.0) and
                    // (200, 4.0) with frequency 150. Row 0 gives deltaF 50, row 1 gives -50, so
                    // F2=100, Y1=2, Y2=4, deltaYinF=100 and value = 0.5*2 + 0.5*4 = 3.
                    for (i = 0; i < assetData.Rows.Count; i++)
                    {
                        F1 = decimal.Parse(assetData.Rows[i]["Frequency"].ToString());
                        deltaF = frequency - F1;
                        if (deltaF < 0)
                        {
                            if (i == 0)
                            {
                                value = decimal.Parse(assetData.Rows[0][columnName].ToString());
                                break;
                            }
                            else
                            {
                                F2 = decimal.Parse(assetData.Rows[i - 1]["Frequency"].ToString());
                                Y1 = decimal.Parse(assetData.Rows[i - 1][columnName].ToString());
                                Y2 = decimal.Parse(assetData.Rows[i][columnName].ToString());
                                deltaYinF = F1 - F2;
                                // Each neighbour is weighted by the distance to the other one, so
                                // a frequency equal to F2 yields Y1, and one approaching F1 tends
                                // to Y2.
                                value = ((F1 - frequency) / deltaYinF * Y1) + ((frequency - F2) / deltaYinF * Y2);
                                break;
                            }
                        }
                        else if (i == (assetData.Rows.Count - 1))
                        {
                            // Reached only when the requested frequency is at or above every row's
                            // frequency.
                            value = decimal.Parse(assetData.Rows[assetData.Rows.Count - 1][columnName].ToString());
                            break;
                        }
                    }
                }
                else
                {
                    value = decimal.Parse(selectedData[0][columnName].ToString());
                }
            }
            catch (DivideByZeroException divByZero_ex)
            {
                MessageBox.Show("DivideByZeroException!" + Environment.NewLine + Environment.NewLine + "(Error: " + divByZero_ex.Message + ")", "DivideByZero Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Errors are shown in a dialog, and the EXCEPTION code, -3, is returned in place
                // of a value.
                return (decimal)ReturnCode.EXCEPTION;
            }
            catch (Exception ex)
            {
                MessageBox.Show("(Error: " + ex.Message + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return (decimal)ReturnCode.EXCEPTION;
            }
            return value;
        }


        /// <summary>
        /// Searches the assets dictionary, in enumeration order, for the first key that the model
        /// pattern matches and whose first list element names a HWInterfaceType other than None. On
        /// success it writes that type and the second element's text to the ref parameters and
        /// returns true. A null dictionary or no usable match returns false.
        /// </summary>
        public bool FindEquipmentAddress(string model, Dictionary<string, ArrayList> assets, ref InstrumentObject.HWInterfaceType equipInterfaceType, ref string equipAddress)
        {
            if (assets == null)
            {
                return false;
            }

            // Each underscore in the model becomes \w, so it matches any one letter, digit or
            // underscore; for example MS46_22 matches MS46122. The rest of the model is read as a
            // regular expression and, being unanchored, may match anywhere in the key.
            string modifiedModel = model.Replace("_", "\\w");

            foreach (KeyValuePair<string, ArrayList> temp in assets)
            {
                Match m = Regex.Match(temp.Key, modifiedModel);
                if (m.Success)
                {
                    try
                    {
                        // Parsed case-insensitively. Text that is not a HWInterfaceType name ends
                        // the whole search with false instead of moving on to the next key.
                        equipInterfaceType = (InstrumentObject.HWInterfaceType)Enum.Parse(typeof(InstrumentObject.HWInterfaceType), temp.Value[0].ToString(), true);
                    }
                    catch (Exception)
                    {
                        return false;
                    }

                    // A matching entry of type None is skipped, but equipInterfaceType has already
                    // been overwritten with None.
                    if (equipInterfaceType != InstrumentObject.HWInterfaceType.None)
                    {
                        equipAddress = temp.Value[1].ToString();
                        return true;
                    }
                }
            }

            return false;
        }

    }
}
