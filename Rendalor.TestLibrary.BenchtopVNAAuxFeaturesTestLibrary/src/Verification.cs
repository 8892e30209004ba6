/*
 * Runs the individual verification steps of an instrument test sequence. Each public step returns
 * a ReturnCode as an int. Most steps read limits or prompt text from a spec row fetched with
 * GetSpecsRow, then collect a value from an operator input box, a dialog or the instrument. They
 * store the outcome with SaveResultsIntoDatabase and advance ProgressBar, finishing at 100 in a
 * finally block. Exceptions become ERROR_EXCEPTION with ReportError, and ThreadAbortException
 * becomes ERROR_CANCELLED. The LED check is split into Initialize, Iterate and Terminate methods
 * that pass one open instrument session through the shared args list.
 */
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Reflection;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
	
	internal partial class Verification : Common
	{
		readonly long[] m_selectedTestID;
		/// <summary>
		/// Used directly by SaveConfiguration to look up the product ID and the components already
		/// recorded for it.
		/// </summary>
		readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;
		readonly string m_pipeName;

		/// <summary>
		/// Keeps its own copies of the arguments it also hands to the base constructor.
		/// </summary>
		public Verification(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName) : base(selectedTestID, databaseAdapter, pipeName) {
			m_selectedTestID = selectedTestID;
			m_databaseAdapter = databaseAdapter;
			m_pipeName = pipeName;
		}

		protected override void Dispose(bool isDisposing) {
			base.Dispose(isDisposing);
		}

		/// <summary>
		/// Asks the operator for two hour totals and passes only when both meet their limits. An
		/// empty or non-numeric entry aborts the step as an exception.
		/// </summary>
		public int OvenTimeCheck()
		{
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
			try
			{
				ProgressBar = 1;
				DataRow testScpec = base.GetSpecsRow("TestDescription,MeasurementDescription");
				if (testScpec == null)
				{
					throw new NullReferenceException("Failed to get test specifications from Database");
				}
				ProgressBar += 3;				
				// LowerLimit is the minimum for failure-free hours and UpperLimit is the minimum
				// for total hours; the comparison below pairs them that way.
				int oventTimeLimit = Convert.ToInt32(testScpec["LowerLimit"]);
				int TotalaboveTimeLimit = Convert.ToInt32(testScpec["UpperLimit"]);
				ProgressBar += 3;

				string strOvenTime = Interaction.InputBox("Enter in Hours the 'TOTAL TIME' unit serial number : " + devInfo.SerialNumber + " has spent in the oven or chamber.", "Oven Time check");
				double dblOvenTotalTime = 0;
				try
				{
					dblOvenTotalTime = Convert.ToDouble(strOvenTime);
					
				}
				catch
				{
					ShowExecMessage("The Oven time entered is not a numeric value!", MsgBoxStyle.OkOnly);
					// Rethrown after the message box so the outer catch records ERROR_EXCEPTION
					// and skips saving any result.
					throw new FormatException("The Oven time entered is not a numeric value!");
					
				}

				ReportActivity("Reported Total Oven time for unit serial number : " + devInfo.SerialNumber + " is " + dblOvenTotalTime + " Hours...");
				ReportActivity("Minimum required Time is : " + TotalaboveTimeLimit + " Hours...");

				string strOvenTimeWithNoFailure = Interaction.InputBox("Enter in Hours the amount of 'Failure Free Time' unit serial number : " + devInfo.SerialNumber + " has spent in the oven or chamber.", "Oven Time check");
				double dblOvenTimewithNoFailure = 0;
				try
				{
                    dblOvenTimewithNoFailure = Convert.ToDouble(strOvenTimeWithNoFailure);
					
				}
				catch
				{
					ShowExecMessage("The Oven time entered is not a numeric value!", MsgBoxStyle.OkOnly);
					throw new FormatException("The Oven time entered is not a numeric value!");
					
				}
                ReportActivity("Reported 'Failure Free Time' in Oven for unit serial number : " + devInfo.SerialNumber + " is " + dblOvenTimewithNoFailure + " Hours...");
				ReportActivity("Minimum required Time is : " + oventTimeLimit + " Hours...");
				
				// Both conditions must hold. With LowerLimit 100 and UpperLimit 200, entries of
				// 150 failure-free and 180 total hours fail because 180 < 200.
				if (dblOvenTimewithNoFailure >= oventTimeLimit & dblOvenTotalTime >= TotalaboveTimeLimit)
				{
                    result = ReturnCode.Success;
				}
				else
				{
                    result = ReturnCode.ERROR_FAIL;
				}
				ProgressBar = 95;
				DataTable objResultTable = null;
                // The first stored value is failure-free hours and the second is total hours, each
                // rounded to one decimal, so 12.345 becomes 12.3. Convert.ToBoolean yields true
                // for any non-zero return-code value.
                SaveResultsIntoDatabase(Convert.ToBoolean((int)result), Math.Round(dblOvenTimewithNoFailure, 1), "Error Free Hours = " + Math.Round(dblOvenTimewithNoFailure, 1), Math.Round(dblOvenTotalTime, 1), "Total Oven Hours = " + Math.Round(dblOvenTotalTime, 1), "", ref objResultTable, false);
			}
			
			catch (ThreadAbortException)
			{
				result = ReturnCode.ERROR_CANCELLED;
			}
			
			catch (Exception e)
			{
				result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}
			
			finally
			{
                ProgressBar = 100;
			}
			return ((int)result);
		}
		
		
		/// <summary>
		/// Opens a session to the unit from devInfo, presets it, runs its built-in self test and
		/// records pass when the reported error count is zero.
		/// </summary>
		public int SelfTest()
		{
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
			Rendalor_MS46000x objDUT = null;
			try
			{
				ProgressBar = 1;
				objDUT = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
				ReportActivity("Opening DUT session...");
				objDUT.OpenSession(100000, false, true, true);
				ProgressBar += 10;
				ReportActivity("Resetting DUT to default setup...");
				objDUT.Preset();
				ProgressBar += 10;
				ReportActivity("Performing Self Test...");
				// The count returned by the instrument decides the result; any non-zero count is a
				// failure and is included in the stored text.
				int iErrorCount = objDUT.SelfTest();
				ProgressBar = 80;
				ReturnCode testResult;
				string strResult = string.Empty;
				if (iErrorCount == 0)
				{
					testResult = ReturnCode.Success;
					strResult = "Pass; No Error";
				}
				else
				{
					testResult = ReturnCode.ERROR_FAIL;
					strResult = "Fail; Error Count=" + iErrorCount;
				}
				ProgressBar = 95;
				DataTable objResultTable = null;
                // The numeric value stored is the integer form of the return code itself, not the
                // error count.
                SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), Convert.ToDouble((int)testResult), strResult, 0, "", "", ref objResultTable, false);
				result = testResult;
			}
			
			catch (ThreadAbortException)
			{
                result = ReturnCode.ERROR_CANCELLED;
			}
			catch (Exception e)
			{
                result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}
			finally
			{
                // Runs on every path, including cancellation and exceptions, so the session opened
                // above is shut down even when the test fails part way.
                TurnOffVnaAndClose(ref objDUT, 1);
                ProgressBar = 100;
			}
			return ((int)result);
		}
		

		/// <summary>
		/// Shows test prompt 1 and turns the operator's answer into the result. Yes or Ok passes,
		/// No fails, and Cancel ends the step.
		/// </summary>
		public int SingleUserInstructionNoDUTControl()
		{
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
			
			try
			{
				ProgressBar = 10;
				MsgBoxResult userResponse = ShowTestPrompt(1, MsgBoxStyle.YesNoCancel);
				ProgressBar = 80;
                ReturnCode testResult;
				string strResult = string.Empty;
				if ((userResponse == MsgBoxResult.Yes || userResponse == MsgBoxResult.Ok))
				{
                    testResult = ReturnCode.Success;
					strResult = "Pass";
				}
				else if ((userResponse == MsgBoxResult.Cancel))
				{
					// Cancel is reported through the general exception path, so it returns
					// ERROR_EXCEPTION with this message rather than ERROR_CANCELLED.
					throw new Exception("Test cancelled...");
				}
				else
				{
                    testResult = ReturnCode.ERROR_FAIL;
					strResult = "Fail";
				}
				ProgressBar = 95;
				DataTable objResultTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), Convert.ToDouble((int)testResult), strResult, 0, "", "", ref objResultTable,true);
				result = testResult;
			}
			
			catch (ThreadAbortException)
			{
                result = ReturnCode.ERROR_CANCELLED;
			}
			
			catch (Exception e)
			{
                result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}
			
			finally
			{
                ProgressBar = 100;
			}
			return ((int)result);
		}
		
		
		/// <summary>
		/// Prompts for a free-form value described by the spec row. When the row asks for it, the
		/// step checks the value against inclusive limits; otherwise any non-empty entry passes.
		/// </summary>
		public int SingleUserInputNoDUTControl()
		{
            ReturnCode result = ReturnCode.ERROR_CANCELLED;

			try
			{
                ProgressBar = 10;
				DataRow testScpec = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (testScpec == null)
				{
					throw new NullReferenceException("Failed to get test specifications from Database");
				}

                char[] delim =",".ToCharArray();
                // Stimulas must hold at least four comma-separated fields: dialog title, prompt,
                // default answer and a boolean limit flag, for example "Power, Enter level, 0,
                // true". Fewer fields throw an index error and end as ERROR_EXCEPTION.
                string[] StimtoUse = testScpec["Stimulas"].ToString().Split(delim);
				
				string strNameOFGroup = Convert.ToString(StimtoUse[0].Trim());
				string strPrompt = Convert.ToString(StimtoUse[1].Trim());
				string strDefaultAnswer = Convert.ToString(StimtoUse[2].Trim());
				// Convert.ToBoolean accepts "True" or "False" in any letter case; any other text
				// throws.
				bool blnUpperOrLower = Convert.ToBoolean(StimtoUse[3].Trim());
                string strUnit = testScpec["SpecUnits"].ToString();

				// These defaults cover the whole double range and are replaced by spec limits only
				// when the flag is true.
				double dblupperlimit = double.MaxValue;
				double dbllowerlimit = double.MinValue;

                if (blnUpperOrLower)
                {
                    dblupperlimit = Convert.ToDouble(testScpec["UpperLimit"]);
                    dbllowerlimit = Convert.ToDouble(testScpec["LowerLimit"]);
                }
        
				string strinput = Interaction.InputBox(strPrompt, strNameOFGroup, strDefaultAnswer);
				ProgressBar = 80;
				string strResult = string.Empty;

				// An empty return covers both the Cancel button and an answer the operator
				// cleared, and both are treated as cancellation.
				if (strinput == "")
				{
					throw new Exception("Test cancelled...");
				}
				else
				{
                    ReturnCode testResult = ReturnCode.Success;
					if (blnUpperOrLower)
                    {
						// The range is inclusive: with limits 1.0 and 2.0 an entry of "2.0" passes
						// and "2.01" fails. Non-numeric text throws here and ends as
						// ERROR_EXCEPTION.
						if ((Convert.ToDouble(strinput) >= dbllowerlimit & Convert.ToDouble(strinput) <= dblupperlimit))
						{
                            testResult = ReturnCode.Success;
						}
						else
						{
                            testResult = ReturnCode.ERROR_FAIL;
						}
					}
					ProgressBar = 95;
					DataTable objResultTable = null;
					if (blnUpperOrLower)
					{
                        SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), Convert.ToDouble(strinput), strinput + " " + strUnit, 0, "", "", ref objResultTable, true);
					}
					else
					{
                        // Without limits the result stays Success, the raw text is stored as the
                        // result string and the numeric value is 0.
                        SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), Convert.ToDouble(0), strinput, 0, "", "", ref objResultTable, true);
					}
					result = testResult;
				}
			}
			catch (ThreadAbortException)
			{
                result = ReturnCode.ERROR_CANCELLED;
			}
			catch (Exception e)
			{
                result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}
			
			finally
			{
				ProgressBar = 100;
			}
			return ((int)result);
		}

		/// <summary>
		/// Builds a modal form listing the expected components with model and serial-number fields,
		/// prefilled from components already recorded for the product. On OK it saves the entries
		/// as one delimited string; on Cancel it saves nothing and returns ERROR_CANCELLED.
		/// </summary>
		public int SaveConfiguration()
		{
            ReturnCode result = ReturnCode.ERROR_CANCELLED;

			try
			{
                ProgressBar = 10;
                long productID = -1;
				if (!m_databaseAdapter.GetProductID(ref productID, devInfo.SerialNumber, devInfo.ModelNumber, productStatus))
				{
					throw new Exception("Failed to get productID from database.");
				}

				DataRow testScpec = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (testScpec == null)
				{
					throw new NullReferenceException("Failed to get test specifications from Database");
				}
				// Groups are separated by ';'. Each group is "count, description, model[,
				// model...]", for example "2,Cable,ModelA;1,Module,ModelB,ModelC" gives two rows
				// with a fixed model label and a third row with a two-item combo box.
				string[] options = testScpec["Stimulas"].ToString().Split(new string[] { ";" }, System.StringSplitOptions.None);

				DataTable existingComponents = new DataTable();
				// Existing rows are matched to form rows by position only, so the nth record
				// prefills the nth row of the form.
				m_databaseAdapter.GetReportedComponentsForProduct(productID, ref existingComponents, stationType);

                Form frm = new Form();
                frm.Text = "Save " + devInfo.ModelNumber + " SN " + devInfo.SerialNumber + " Components";
                frm.StartPosition = FormStartPosition.CenterParent;
				
				TableLayoutPanel table = new TableLayoutPanel();
				table.AutoSize = true;
				table.ColumnCount = 6;
				table.RowCount = options.Length;
                table.Name = "table";

                // row numbers form rows across all groups starting at 1, while rowPos counts only
                // rows that get a check button and is passed on as the port number.
                int row = 1;
				int width = 0;
                int rowPos = 1;
				for (int i = 1; i <= options.Length; i++)
				{
					width = 0;
					string[] groups = options[i-1].Split(new string[] { "," }, System.StringSplitOptions.None);
					int cnt = int.Parse(groups[0].Trim());
					for (int j = 0; j < cnt; j++)
					{
						DataRow r = null;
						if (existingComponents.Rows.Count >= row)
						{
							r = existingComponents.Rows[row - 1];
						}
						
						Label l = new Label();
						l.AutoSize = true;
						l.Text = groups[1].Trim();
						l.Anchor = AnchorStyles.Right;
                        // The "Prefix_row" naming is what OK_Click relies on. Only names with
                        // exactly one underscore become columns, so the "lSN" labels below are
                        // left out of the saved data.
                        l.Name = "Description_" + row.ToString();
                        table.Controls.Add(l, 1, row);
						width += l.Width;

						// Exactly three fields give a fixed model label, more than three give a
						// combo box of the listed models, and fewer than three stop the step with
						// an exception.
						if (groups.Length == 3)
						{
							System.Windows.Forms.Label model = new System.Windows.Forms.Label();
							model.AutoSize = true;
							model.Text = groups[2].Trim();
							model.Anchor = AnchorStyles.None;
							model.Name = "Model_" + row.ToString();
							table.Controls.Add(model, 2, row);
							width += model.Width;
						}
						else if (groups.Length > 3)
						{
							ComboBox cb = new ComboBox();
                            for (int k = 2; k < groups.Length; k++)
                            {
                                cb.Items.Add(groups[k].Trim());
                            }
                            cb.Name = "Model_" + row.ToString();
                            if (existingComponents.Rows.Count >= row)
                            {
                                // Setting Text shows the recorded model even if it is not one of
                                // the listed items.
                                cb.Text = r["ComponentModel"].ToString();
                            }
                            table.Controls.Add(cb, 2, row);
                            width += cb.Width;
						}
						else
						{
							throw new System.Exception("Configuration of the unit is not set up correctly in databaase.");
						}

						System.Windows.Forms.Label sn = new System.Windows.Forms.Label();
						sn.Text = "SN:";
						sn.AutoSize = true;
						sn.Anchor = AnchorStyles.Right;
                        sn.Name = "lSN" + row.ToString();
						table.Controls.Add(sn, 3, row);
						width += sn.Width;

						TextBox snTB = new TextBox();
						snTB.Width = 100;
						snTB.Name = "SerialNumber_" + row.ToString();
                        if (existingComponents.Rows.Count >= row)
                        {
                            snTB.Text = r["ComponentSN"].ToString();
                        }
                        table.Controls.Add(snTB, 4, row);

						// groups[2] always exists here because groups with fewer than three fields
						// have already thrown above.
						if (groups[2].Contains("MS46131"))
						{
							Button b = new Button();
							b.Text = "?";
							b.Width = b.Height;
                            b.Click += new EventHandler(ConnCheck_Click);
                            // The Tag packs port number, target text-box name, interface type and
                            // address as comma-separated fields; ConnCheck_Click splits it back
                            // apart in this order.
                            b.Tag = rowPos + "," + snTB.Name + "," + devInfo.InterfaceType + "," + devInfo.InterfaceAddress;
                            table.Controls.Add(b, 5, row);

                            rowPos++;
						}

                        row++;
					}
				}

				FlowLayoutPanel flp = new FlowLayoutPanel();
				flp.FlowDirection = FlowDirection.RightToLeft;
                Button okB = new Button();
                okB.Text = "OK";
                okB.Tag = devInfo.ModelNumber + "," + devInfo.SerialNumber;
				okB.Tag = productID.ToString();
                // OK_Click parses this Tag as a long, so it must hold plain digits such as the
                // product ID assigned above.
                okB.Click += new EventHandler(OK_Click);
				// OK_Click runs before ShowDialog returns, so the form's Tag already holds the
				// serialized table when the result is read below.
				okB.DialogResult = DialogResult.OK;
				okB.Anchor = AnchorStyles.Left;
                
				Button cancelB = new Button();
				cancelB.Text = "Cancel";
				cancelB.Anchor = AnchorStyles.Left;
				cancelB.DialogResult = DialogResult.Cancel;

				flp.Controls.Add(okB);
				flp.Controls.Add(cancelB);

				table.Dock = DockStyle.Top;
				flp.Dock = DockStyle.Bottom;

				frm.Controls.Add(table);
				frm.Controls.Add(flp);
				frm.Width = width + 50;

                // If the dialog is cancelled or closed, the result stays ERROR_CANCELLED and
                // nothing is written to the database.
                ReturnCode testResult = ReturnCode.ERROR_CANCELLED;
				string resultDisplay = string.Empty;
                if (frm.ShowDialog() == DialogResult.OK)
                {
                    // The string has rows separated by '|' and fields by '~'. Its field order
                    // matches the column list passed to SaveResultsIntoDatabase below.
                    resultDisplay = frm.Tag.ToString();
                    testResult = ReturnCode.Success;
					DataTable objResultTable = null;
					SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), 0, resultDisplay, 0, "ComponentDescription,ComponentModel,ComponentSN", "", ref objResultTable, true);
                }

                ProgressBar = 95;
				frm.Dispose();
				result = testResult;
			}
			catch (ThreadAbortException)
			{
                result = ReturnCode.ERROR_CANCELLED;
			}
			catch (Exception e)
			{
                result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}
			finally
			{
                ProgressBar = 100;
			}
			return ((int)result);
		}


		/// <summary>
		/// Reads the serial number of the item on one port directly from the instrument and writes
		/// it into that row's serial-number box. Any error is shown in a message box, and the
		/// session is closed on every path.
		/// </summary>
		private void ConnCheck_Click(object sender, EventArgs e)
        {
            Rendalor_MS46131A vna = null;
            try
            {
                Button b = (Button)sender;
                string t = b.Tag.ToString();
                string[] split = t.Split(new string[] { "," }, StringSplitOptions.None);
                int port = int.Parse(split[0]);
                string txt = split[1].Trim();
                Rendalor.Instrument.InstrumentObject.HWInterfaceType hw = (Rendalor.Instrument.InstrumentObject.HWInterfaceType)short.Parse(split[2]);
                vna = new Rendalor_MS46131A(hw, split[3]);
                vna.OpenSession(60000, false, true, true);
                string snot = vna.GetExtSNforPortNumber(port);
                Control parent = (Control)b;
                // Walks up to the top-level form so that Find can search every nested control for
                // the target text box.
                while (parent.Parent != null)
                {
                    parent = parent.Parent;
                }
                Control matching = ((Control[])(parent.Controls.Find(txt, true))).FirstOrDefault();
                matching.Text = snot;
            }
            catch (Exception exx)
            {
                System.Windows.Forms.MessageBox.Show(exx.Message);
            }
            finally
            {
                // A ref argument must match the parameter type exactly, so the session is first
                // copied into a local of the base instrument type.
                Rendalor_MS46000x vnaToClose = vna;
                ReturnVNAToContinuousSweepCloseDUTSession(ref vnaToClose, 1);
            }
        }

        /// <summary>
        /// Serializes the component table into the form's Tag so SaveConfiguration can read it
        /// after the dialog closes.
        /// </summary>
        private void OK_Click(object sender, EventArgs e)
        {

            Button b = (Button)sender;
            string t = b.Tag.ToString();
            long row = long.Parse(t);
            Control parent = (Control)b;
            while (parent.Parent != null)
            {
                parent = parent.Parent;
            }            
            Control table = ((Control[])(parent.Controls.Find("table", true))).FirstOrDefault();
            
            DataTable dt = new DataTable();

            // First pass: creates one string column per distinct name prefix, in control order.
            // Because each row adds Description, Model and SerialNumber in that order, the columns
            // come out in that order.
            for (int j = 0; j < ((TableLayoutPanel)table).Controls.Count; j++)
            {

                string[] spl = ((TableLayoutPanel)table).Controls[j].Name.Split(new char[] { '_' });
                if (spl.Length == 2)
                {
                    if (!(dt.Columns.Contains(spl[0])))
                    {
                        dt.Columns.Add(new DataColumn(spl[0],typeof (string)));
                    }
                }
            }

            for (int j = 0; j < ((TableLayoutPanel)table).Controls.Count; j++)
            {
                string[] spl = ((TableLayoutPanel)table).Controls[j].Name.Split(new char[] { '_' });
                if (spl.Length == 2)
                {
                    int r = int.Parse(spl[1]);
                    // Adds a row the first time a new row number appears. This works because
                    // controls were added in ascending row order, so row r is reached only after
                    // rows 1 to r-1 exist.
                    if (dt.Rows.Count < r)
                    {
                        dt.Rows.Add(dt.NewRow());
                    }
                    dt.Rows[r - 1][spl[0]] = ((TableLayoutPanel)table).Controls[j].Text.Trim();
                }
            }

            string resultDisplay = "";
            // Two rows give, for example, "Cable~ModelA~123|Cable~ModelB~456", with no trailing
            // separators.
            for (int j = 0; j < dt.Rows.Count; j++)
            {
                for (int k=0;k < dt.Columns.Count; k++)
                {
                    resultDisplay += dt.Rows[j][k];
                    if (k < dt.Columns.Count - 1)
                    {
                        resultDisplay += "~";
                    }
                }
                if (j < dt.Rows.Count - 1)
                {
                    resultDisplay += "|";
                }
            }
            // parent is the top-level form, which is the object whose Tag SaveConfiguration reads.
            parent.Tag = resultDisplay;
            
        }

		/// <summary>
		/// Passes itself and its own method name, "LEDCheck", to MultipleMeasurements; the
		/// companion methods share that name as a prefix.
		/// </summary>
		public int LEDCheck()
		{
			object localThis = this;
			return MultipleMeasurements(ref localThis, MethodBase.GetCurrentMethod().Name);
		}

        /// <summary>
        /// Opens a session, presets the unit and sets up a single channel with one trace. It then
        /// appends the session to args so later methods can read it back as args[0]. On failure the
        /// session is closed and nothing is appended.
        /// </summary>
        public int LEDCheck_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
            Rendalor_MS46000x objDUT = null;
			try
			{
				ProgressBar += 3;
				objDUT = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
				ReportActivity("Opening DUT session...");
				objDUT.OpenSession(60000, false, true, true);
				ProgressBar += 3;
				ReportActivity("Resetting DUT to default setup...");
				objDUT.Preset(false);
				ReportActivity("Setting DUT to Single channel display layout and making it Active...");
				objDUT.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1);
				objDUT.SetActiveChannel(1);
				ProgressBar += 3;
				ReportActivity("Setting DUT Trace count to 1 ...");
				objDUT.SetTraceCount(1, 1);
				ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
				objDUT.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1);
				objDUT.SetActiveTrace(1, 1);
				args.Add(objDUT);
                result = ReturnCode.Success;
			}

			catch (ThreadAbortException)
			{
				if (objDUT != null)
				{
					objDUT.CloseSession();
					objDUT = null;
				}
                result = ReturnCode.ERROR_CANCELLED;
			}
			
			catch (Exception e)
			{
				if (objDUT != null)
				{
					objDUT.CloseSession();
					objDUT = null;
				}
                result = ReturnCode.ERROR_EXCEPTION;
				ReportError(e.Message);
			}

            finally
            {
                // The progress bar is reset to 0 rather than 100, on success and failure alike.
                ProgressBar = 0;
            }


            return ((int)result);
		}
		
        /// <summary>
        /// Runs one port's LED check on the session held in args[0]. Each call reads its port
        /// number from Stimulas and its measurement parameter from the SParameter column of the
        /// current spec row.
        /// </summary>
        public int LEDCheck_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
            Rendalor_MS46000x objDUT = (Rendalor_MS46000x)args[0];
            
            try
            {
                ProgressBar = 20;
                DataRow testScpec = base.GetSpecsRow("Stimulas, SParameter");
                if (testScpec == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }


                string strSParameter = testScpec["SParameter"].ToString();
                int nCurrentPort = Convert.ToInt32(testScpec["Stimulas"].ToString().Trim());

                ReportActivity("Testing Port " + nCurrentPort + "...");

                ReportActivity("Setting Parameter type to " + strSParameter + "...");


                // Enum.Parse is case-sensitive, and a name outside MeasurementParameter throws
                // ArgumentException, which closes the session in the catch below.
                objDUT.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)System.Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), strSParameter));

                ReturnCode testResult = ReturnCode.ERROR_CANCELLED;
                string strResult = string.Empty;
                MsgBoxResult userResponse = MsgBoxResult.Cancel;
				// Port 1 also asks about the Remote LED, except on models whose number contains
				// "122".
				if(nCurrentPort == 1)
				{
					if(objDUT.ModelNumber.ToUpper(locale).Contains("122")) //MS46122A is special
					{
                        userResponse = ShowExecMessage("Is Port # " + nCurrentPort + " LED illuminated on the DUT Front Panel? " + Environment.NewLine + Environment.NewLine, MsgBoxStyle.YesNoCancel, 0L);
					}
					else
					{
                        userResponse = ShowExecMessage("Is Port # " + nCurrentPort + " LED illuminated on the DUT Front Panel? " + Environment.NewLine + Environment.NewLine + "and is the 'Remote' LED also illuminated on the DUT Front Panel?", MsgBoxStyle.YesNoCancel, 0L);
					}
				}
				else
				{
                    userResponse = ShowExecMessage("Is Port # " + nCurrentPort + " LED illuminated on the DUT Front Panel?", MsgBoxStyle.YesNoCancel, 0L);
				}
                if ((userResponse == MsgBoxResult.Cancel))
                {
                    // Aborting the current thread sends control to the ThreadAbortException catch
                    // below. On .NET Framework the runtime re-raises that exception at the end of
                    // the catch, so the abort continues past this method after the finally block.
                    Thread.CurrentThread.Abort();
                }
                else if ((userResponse == MsgBoxResult.No))
                {
                    testResult = ReturnCode.ERROR_FAIL;
                    strResult = "Fail";
                }
                else
                {
                    testResult = ReturnCode.Success;
                    strResult = "Pass";
                }
                ProgressBar = 95;
                DataTable objResultTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean((int)testResult), Convert.ToDouble((int)testResult), strResult, 0, "", "", ref objResultTable, false);
                result = testResult;
            }
            catch (ThreadAbortException)
            {
                // Setting objDUT to null clears only this local; args[0] still refers to the
                // now-closed session.
                if (objDUT != null)
                {
                    objDUT.CloseSession();
                    objDUT = null;
                }
                result = ReturnCode.ERROR_CANCELLED;
            }

            catch (Exception e)
            {
                if (objDUT != null)
                {
                    objDUT.CloseSession();
                    objDUT = null;
                }
                result =ReturnCode.ERROR_EXCEPTION;
                ReportError(e.Message);
            }

            finally
            {
                ProgressBar = 100;
            }
            return ((int)result);
        }
        
        /// <summary>
        /// Closes the session stored in args[0] in its finally block, so the session is released
        /// even if the body fails.
        /// </summary>
        public int LEDCheck_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode result = ReturnCode.ERROR_CANCELLED;
            Rendalor_MS46000x objDUT = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;
                result = ReturnCode.Success;
            }

            catch (ThreadAbortException)
            {
                result = ReturnCode.ERROR_CANCELLED;
            }

            catch (Exception e)
            {
                result = ReturnCode.ERROR_EXCEPTION;
                ReportError(e.Message);
            }

            finally
            {
                if (objDUT != null)
                {
                    objDUT.CloseSession();
                    objDUT = null;
                }
                ProgressBar = 0;
            }
            return ((int)result);
        }
	}
}
