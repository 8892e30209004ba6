/*
 * Shows a checklist dialog of instrument options and returns the chosen option numbers as a
 * comma-separated string. The constructor turns each allowed option number into a description via
 * LookupOptionsDescription, stores it in optionList keyed by that description, pre-checks the
 * options the device already has, and fills the list through CheckedListBoxRefresh. ItemCheck
 * keeps optionList in step with the boxes. Because every allowed option also goes into
 * shockLineFreqOptions, checking one option clears all the others. Accept builds optionString from
 * the checked items and closes the dialog with OK only when at least one is checked; callers then
 * read the result with GetOptionNumbers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    public partial class frmSetOptions : Form
    {
        /// <summary>
        /// Model number; it decides the description of option 004 and which warning Accept shows.
        /// </summary>
        public string productModel;
        /// <summary>
        /// Keyed by the description text shown in the list, so each description maps back to
        /// exactly one option. Dictionary.Add throws if an allowed option appears twice.
        /// </summary>
        public Dictionary<string, OptionItem> optionList;
        /// <summary>
        /// Filled with every allowed option in the constructor, so it is the whole group treated as
        /// mutually exclusive.
        /// </summary>
        public List<string> shockLineFreqOptions = new List<string>();
        /// <summary>
        /// Null until Accept runs; after that it holds the checked option numbers, e.g. "010, 040",
        /// or is empty when nothing is checked.
        /// </summary>
        public string optionString;
        public struct OptionItem
        {
            public bool Checked;
            public bool Visible;
            public string OptionNumber;
        }

        /// <summary>
        /// An unknown option number makes LookupOptionsDescription throw ArgumentException here.
        /// </summary>
        public frmSetOptions(string modelNumber, List<string> allowedOptions, List<string> deviceOptions)
        {
            InitializeComponent();
            productModel = modelNumber;
            optionList = new Dictionary<string, OptionItem>();
            OptionItem tempOption = new OptionItem();
            foreach (string s in allowedOptions)
            {
                tempOption.Checked = true;
                shockLineFreqOptions.Add(s);
                // Checked was just set to true, so the second test holds whenever the device list
                // contains s; an option is pre-checked exactly when the device already reports it.
                if ((deviceOptions.Contains(s)) &&
                    (tempOption.Checked == (deviceOptions.Count > 0)))
                {
                    tempOption.OptionNumber = s;
                    tempOption.Visible = true;
                    tempOption.Checked = true;
                    optionList.Add(LookupOptionsDescription(s), tempOption);
                }
                else
                {
                    tempOption.OptionNumber = s;
                    tempOption.Visible = true;
                    tempOption.Checked = false;
                    optionList.Add(LookupOptionsDescription(s), tempOption);
                }
            }
            // The refresh's SetItemChecked calls raise ItemCheck. With several pre-checked
            // options, each later check clears those listed before it, leaving only the last one
            // in sorted order checked.
            CheckedListBoxRefresh();

        }
        #region Private Functions
        /// <summary>
        /// Rebuilds the list from the visible entries in optionList, ordered by option number
        /// through OptionSort. It then restores each box's state from optionList and gives the list
        /// focus.
        /// </summary>
        private void CheckedListBoxRefresh()
        {
            CheckedListBox.BeginUpdate();
            string newKey;
            List<string> oldList = new List<string>();
            List<string> newList = new List<string>();
            foreach (var kvp in optionList)
            {
                if (kvp.Value.Visible)
                {
                    oldList.Add(kvp.Value.OptionNumber);
                    newList.Add(kvp.Value.OptionNumber);
                }
                else
                {
                    CheckedListBox.Items.Remove(kvp.Key);
                }
            }
            OptionSort(ref oldList);
            CheckedListBox.Items.Clear();
            foreach (string s in oldList)
            {
                // The key is recomputed from the option number, so it matches the key the
                // constructor stored only while LookupOptionsDescription returns the same text for
                // the same number.
                newKey = LookupOptionsDescription(s);
                CheckedListBox.Items.Add(newKey, false);
                CheckedListBox.SetItemChecked(CheckedListBox.Items.IndexOf(newKey), optionList[newKey].Checked);
            }
            CheckedListBox.EndUpdate();
            CheckedListBox.Select();
            CheckedListBox.Focus();
        }

        /// <summary>
        /// Runs before the box actually changes, so e.NewValue is the state being applied;
        /// Indeterminate is stored as unchecked.
        /// </summary>
        private void CheckedListBox_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            OptionItem option = new OptionItem();
            option.Checked = false;

            if (e.NewValue != CheckState.Indeterminate)
            {
                if (e.NewValue == CheckState.Checked)
                {
                    option.Checked = true;
                }
                else
                {
                    option.Checked = false;
                }
            }

            // The row text is the dictionary key, which lets the handler map the row back to its
            // option number.
            option.OptionNumber = optionList[CheckedListBox.Items[e.Index].ToString()].OptionNumber;
            optionList[CheckedListBox.Items[e.Index].ToString()] = option;
            option.Visible = true;

            // Mutually exclusive shockline frequency options.  Clear others if one gets checked.
            if ((shockLineFreqOptions.Contains(option.OptionNumber)) &&
                (option.Checked))
            {
                ClearMutuallyExclusiveOptions(option.OptionNumber, shockLineFreqOptions);
            }
        }

        /// <summary>
        /// Unchecks every other option in the group, both in optionList and, where the option is
        /// listed, in the CheckedListBox. Options with no optionList entry are skipped.
        /// </summary>
        private void ClearMutuallyExclusiveOptions(string optionNumber, List<string> mutuallyExclusiveOptionNumbers)
        {
            string optionDescription;
            OptionItem option;
            foreach (string oneOption in mutuallyExclusiveOptionNumbers)
            {
                if (oneOption != optionNumber)
                {
                    optionDescription = LookupOptionsDescription(oneOption);
                    if (optionList.ContainsKey(optionDescription))
                    {
                        option = optionList[optionDescription];
                        option.Checked = false;
                        option.OptionNumber = oneOption;
                        option.Visible = true;   // this one should be visible
                        optionList[optionDescription] = option;
                        // if this one is in the option checkbox list, clear it
                        if (CheckedListBox.Items.Contains(optionDescription))
                        {
                            CheckedListBox.SetItemChecked(CheckedListBox.Items.IndexOf(optionDescription), false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each SetItemChecked raises ItemCheck. Since every option is in the exclusive group, each
        /// new check clears the earlier ones, leaving only the last item checked.
        /// </summary>
        private void btnSelectAll_Click(object sender, System.EventArgs e)
        {
            CheckedListBox.BeginUpdate();
            for (int i = 0; i < CheckedListBox.Items.Count ; i++)
            {
                CheckedListBox.SetItemChecked(i, true);
            }
            CheckedListBox.EndUpdate();
        }

        /// <summary>
        /// Joins the checked option numbers with ", " and strips the trailing separator, e.g. "010,
        /// " + "040, " becomes "010, 040".
        /// </summary>
        private void btnAcc_Click(System.Object sender, System.EventArgs e)
        {
            bool shockLineFreq = false;
            optionString = "";
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < CheckedListBox.Items.Count; i++)
            {
                if (CheckedListBox.GetItemChecked(i))
                {
                    sb.Append(optionList[CheckedListBox.Items[i].ToString()].OptionNumber + ", ");
                    optionString = sb.ToString();
                    if (shockLineFreqOptions.IndexOf(optionList[CheckedListBox.Items[i].ToString()].OptionNumber) > -1)
                    {
                        shockLineFreq = true;
                    }
                }
            }
            if (!string.IsNullOrEmpty(optionString))
            {
                optionString = optionString.Remove(optionString.Length - 2);
            }
            // With no checked option from the group, the dialog stays open: a warning chosen by
            // model is shown and DialogResult is left unset.
            if (shockLineFreq == false)
            {
                if (productModel.Contains("MN25"))
                {
                    MessageBox.Show("Please select at least ONE AutoBot Connector option (001, 002, 003, 004, 005) from the list!", "Select AutoBot Connector Options", MessageBoxButtons.OK);
                    return;
                }
                if (productModel.Contains("MS46522B"))
                {
                    MessageBox.Show("Please select at least ONE Frequency option (010, 020, 040 or 043, 082, SM6879, 083) from the list!", "Select VNA Frequency Options", MessageBoxButtons.OK);
                    return;
                }
                MessageBox.Show("Please select at least ONE Frequency option (010, 020, 040, 043, or SM7012) from the list!", "Select VNA Frequency Options", MessageBoxButtons.OK);
                return;
            }
            // Setting DialogResult to OK closes a form that was shown modally.
            DialogResult = DialogResult.OK;
        }

        #endregion

        #region Public Functions
        /// <summary>
        /// Maps an option number, trimmed first, to the text shown in the list. The text for 004
        /// depends on whether productModel contains "MS46121", and any number not listed throws
        /// ArgumentException.
        /// </summary>
        private string LookupOptionsDescription(string optionNumber)
        {
            switch (optionNumber.Trim())
            {
                case "001":
                    return "Option 001: AutoBot N-Type";
                case "002":
                    return "Option 002: AutoBot K-type";
                case "003":
                    return "Option 003: AutoBot 3.5mm-Type";
                case "004":
                    if (productModel.Contains("MS46121"))
                    {
                        return "Option 004: 4 GHz Unit";
                    }
                    else
                    {
                        return "Option 004: AutoBot SMA-Type";
                    }

                case "005":
                    return "Option 005: AutoBot 7-16-Type";
                case "006":
                    return "Option 006: 6 GHz Unit";
                case "010":
                    return "Option 010: 8/8.5 GHz Unit";
                case "014":
                    return "Option 014: 14 GHz Unit";
                case "020":
                    return "Option 020: 20 GHz Unit";
                case "040":
                    return "Option 040: 40 GHz Unit";
                case "043":
                    return "Option 043: 43.5 GHz Unit";
                case "082":
                    return "Option 082: 92 GHz Unit (1 meter cable)";
                case "083":
                    return "Option 083: 92 GHz Unit (5 meter cable)";
                case "SM6879":
                    return "Option SM6879: 92 GHz Unit";
                case "SM7012":
                    return "Option SM7012: Nokia Special Unit";
                default:
                    throw new ArgumentException("Unknown option number " + optionNumber, "optionNumber");
            }
        }

        /// <summary>
        /// Removes all spaces from each entry and sorts the list in place with the default string
        /// comparer, e.g. ["040", "0 10"] becomes ["010", "040"]. An empty list is left as it is,
        /// and the method always returns true.
        /// </summary>
        internal static bool OptionSort(ref List<string> options)
        {
            if (options.Count != 0)
            {
                string[] tempArray = options.ToArray();
                for (int i = 0; i < tempArray.Length; i++)
                {
                    tempArray[i] = tempArray[i].Replace(" ", "");
                }

                Array.Sort(tempArray);
                options.Clear();

                foreach (string curOptNum in tempArray)
                {
                    options.Add(curOptNum);
                }
            }

            return true;
        }

        /// <summary>
        /// Returns null if Accept has not run yet.
        /// </summary>
        internal string GetOptionNumbers()
        {
            return optionString;
        }
        #endregion
        /// <summary>
        /// Unchecks every row; each change passes through ItemCheck, which records it in
        /// optionList.
        /// </summary>
        private void btnClearAll_Click_1(System.Object sender, System.EventArgs e)
        {
            CheckedListBox.BeginUpdate();
            for (int i = 0; i < CheckedListBox.Items.Count; i++)
            {
                CheckedListBox.SetItemChecked(i, false);
            }
            CheckedListBox.EndUpdate();
        }
    }
}
