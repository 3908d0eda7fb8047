/*
 * Assigns employees to application modules, or removes them, by sending SQL against the Employee
 * and WebUsers tables, and keeps the form's layout and choices in the registry between sessions.
 * Both cmdGridDetailsUpdate overloads run a licence count check before assigning. The module code
 * BQ is stored as a flag on the Employee row, and every other code is stored as a WebUsers row
 * carrying the code read from the licence table. fp_GetHiddenCols reads per-column hidden flags
 * from the registry. frmUserManagment_Closed writes hidden flags back, along with window geometry,
 * toolbar state, grid widths, row heights, column positions and combo text. fp_FillCombos builds
 * the view choices from the custom employee and vendor labels.
 */
using System;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValleNex {
	public partial class frmUserManagment : System.Windows.Forms.Form {
		/// <summary>
		/// Doubles each single quote so the value can be placed inside a quoted SQL string literal;
		/// for example O'Neil becomes O''Neil. Convert.ToString turns a null value into an empty
		/// string.
		/// </summary>
		private static string fs_SqlText(object oValue) {
			return Convert.ToString(oValue).Replace("'", "''");
		}

		/// <summary>
		/// Assigns (bAssgnUnAssign true) or removes (false) one employee for one module code and
		/// reports the result on the status bar. It returns true after the write. It returns false
		/// when the licence check fails or any step throws, and the exception itself is not passed
		/// on.
		/// </summary>
		private bool cmdGridDetailsUpdate(bool bAssgnUnAssign, string sEmpID, string sAppCode) {
			bool ret = default;
			int iNoOfUsers = 0, inumUserLicense = 0;
			string sUpdate;
			string sMsg;
			string sAppCds;
			string sCode;
			string sWebAppCode;

			try {

				// sAppCds is used only by the licence check in the assign branch, but it is looked
				// up for removals too.
				sAppCds = mdlGProc.gp_GetProductFlavorCodes(sAppCode);
				//This IF block checks for the Number of Authorized users
				if (bAssgnUnAssign) {
					// ff_chknumOfUsers fills inumUserLicense and iNoOfUsers through ref. Both
					// values appear in the message shown when the check returns false.
					if (ff_chknumOfUsers(sAppCode, ref inumUserLicense, ref iNoOfUsers, true, sAppCds)) {

						//Checking the AppCode for BQ as that Module is Different from other Module
						if (string.Compare(sAppCode, "BQ") == 0) {
							// For BQ, access is a column on the Employee row, set to -1 when
							// assigned and 0 when removed, rather than a WebUsers row.
							sUpdate = "Update Employee Set BQUser=-1 where EmployeeID='" + fs_SqlText(sEmpID) + "';";
							mdlGProc.gf_GenericNonQueryExecute(sUpdate);
							sbfrmMain.Items[0].Text = "User assigned successfully ";
							ret = true;
							return ret;
						} else {
							// Other modules use the AppCode stored in the first row of the licence
							// table, not the key passed in. An empty table throws here, so the
							// method returns false.
							sCode = Conversions.ToString(ff_GetLicTable(sAppCode).Rows[0]["AppCode"]);
							// Each assignment inserts a new row. The statement itself does not
							// look for an existing row with the same employee and code.
							sUpdate = "Insert INTO WebUsers (EmployeeID,Misc1) Values ('" + fs_SqlText(sEmpID) + "','" + fs_SqlText(sCode) + "');";
							mdlGProc.gf_GenericNonQueryExecute(sUpdate);
							sbfrmMain.Items[0].Text = "User assigned successfully ";
							ret = true;
							return ret;
						}

					} else {
						//if Number of maximum authorized users exceed their license, then it displays appropriate message
						sMsg = "Number of authorized users: " + Conversions.ToString(iNoOfUsers) + "\n";
						// Uses the first custom employee and vendor labels so the message shows
						// the site's own names for these record types.
						sMsg = sMsg + "Number of " + mdlGProc.gs_Employee_CusLabels[0] 
							+ " and " + mdlGProc.gs_Vendor_CusLabels[0]
							+ " marked as users: " + Conversions.ToString(inumUserLicense) + "\n";
						sMsg = sMsg + "\n";
						sMsg = sMsg + "If you like to obtain additional user licenses, please \n";
						sMsg = sMsg + "contact Northwind software Inc. at 555-0100 or via \n";
						sMsg = sMsg + "email at sales@northwind.example\n";
						MessageBox.Show(sMsg, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
						ret = false;
						return ret;
					}

				} else {
					// Removal runs no licence check and writes straight away.
					if (string.Compare(sAppCode, "BQ") == 0) {
						sUpdate = "Update Employee Set BQUser=0 where EmployeeID='" + fs_SqlText(sEmpID) + "';";
						mdlGProc.gf_GenericNonQueryExecute(sUpdate);
						sbfrmMain.Items[0].Text = "User removed successfully";
					} else {
						sWebAppCode = Conversions.ToString(ff_GetLicTable(sAppCode).Rows[0]["AppCode"]);
						// The delete matches both the employee and the module code, so the
						// employee's WebUsers rows for other modules are kept.
						sUpdate = "Delete From  WebUsers where EmployeeID='" + fs_SqlText(sEmpID) + "' AND Misc1='" + fs_SqlText(sWebAppCode) + "';";
						mdlGProc.gf_GenericNonQueryExecute(sUpdate);
						sbfrmMain.Items[0].Text = "User removed successfully";
					}
				}

				// Only the removal branch reaches this line, because both assign paths have
				// already returned.
				ret = true;

			} catch (Exception ex) {
				ret = false;
			}
			return ret;
		}

		/// <summary>
		/// Grid-driven version of the same update. The module comes from the active cell's column
		/// key, and the employee ID comes from the ProductsEmployees cell of the active row. For
		/// the non-BQ assign path and for removals, the checkbox cell is set to match the write.
		/// Errors are shown in a message box, and no status is returned.
		/// </summary>
		private void cmdGridDetailsUpdate(bool bAssgnUnAssign) {
			int iNoOfUsers = 0, inumUserLicense = 0;
			string sUpdate;
			string sMsg;
			string sCode;
			string sWebAppCode;
			string sAppCode;
			string sAppCds;

			try {

				// This throws if no cell is active. The exception is caught below and its
				// message is shown.
				sAppCode = grdDetails.ActiveCell.Column.Key; //Active Column Key 
				// Runs before the ProductsEmployees test below, so the lookup also happens when
				// the employee column itself is active.
				sAppCds = mdlGProc.gp_GetProductFlavorCodes(sAppCode);
				//grdDetails.ActiveRow.Cells("ProductsEmployees").Value gives the EmpID

				if (string.Compare(grdDetails.ActiveCell.Column.Key, "ProductsEmployees") == 0) {

				} else {
					//This IF block checks for the Number of Authorized users
					if (bAssgnUnAssign) {
						bAssgnUnAssign = false;
						// As in the other overload, the two counts come back through ref and are
						// used only by the message shown when the check fails.
						if (ff_chknumOfUsers(grdDetails.ActiveCell.Column.Key, ref inumUserLicense, ref iNoOfUsers, true, sAppCds)) {
							//Checking the AppCode for BQ as that Module is Different from other Module
							if (string.Compare(grdDetails.ActiveCell.Column.Key, "BQ") == 0) {
								// The employee ID is read from the active row's ProductsEmployees
								// cell and quoted through fs_SqlText.
								sUpdate = "Update Employee Set BQUser=-1 where EmployeeID='" + fs_SqlText(grdDetails.ActiveRow.Cells["ProductsEmployees"].Value) + "';";
								mdlGProc.gf_GenericNonQueryExecute(sUpdate);
							} else {
								// An empty licence table throws, and the exception's message is shown
								// below.
								sCode = Conversions.ToString(ff_GetLicTable(grdDetails.ActiveCell.Column.Key).Rows[0]["AppCode"]);
								// Inserts the employee with the licence-table code, then ticks the
								// cell so the grid matches the new row.
								sUpdate = "Insert INTO WebUsers (EmployeeID,Misc1) Values ('" + fs_SqlText(grdDetails.ActiveRow.Cells["ProductsEmployees"].Value) + "','" + fs_SqlText(sCode) + "');";
								mdlGProc.gf_GenericNonQueryExecute(sUpdate);
								//This part has been added to give the UI Checkbox as check
								grdDetails.ActiveCell.Value = true;
							}
						} else {
							//if Number of maximum authorized users exceed their license, then it displays appropriate message
							sMsg = "Number of authorized users: " + Conversions.ToString(iNoOfUsers) + "\n";
							sMsg = sMsg + "Number of " + mdlGProc.gs_Employee_CusLabels[0] 
								+ " and " + mdlGProc.gs_Vendor_CusLabels[0]
								+ " marked as users: " + Conversions.ToString(inumUserLicense) + "\n";
							sMsg = sMsg + "\n";
							sMsg = sMsg + "If you like to obtain additional user licenses, please \n";
							sMsg = sMsg + "contact Northwind software Inc. at 555-0100 or via \n";
							sMsg = sMsg + "email at sales@northwind.example\n";
							MessageBox.Show(sMsg, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}

					} else {
						// Removal mirrors the other overload: it clears the BQ flag, or deletes
						// the WebUsers row for this module's licence code.
						if (string.Compare(grdDetails.ActiveCell.Column.Key, "BQ") == 0) {
							sUpdate = "Update Employee Set BQUser=0 where EmployeeID='" + fs_SqlText(grdDetails.ActiveRow.Cells["ProductsEmployees"].Value) + "';";
							mdlGProc.gf_GenericNonQueryExecute(sUpdate);
						} else {
							sWebAppCode = Conversions.ToString(ff_GetLicTable(grdDetails.ActiveCell.Column.Key).Rows[0]["AppCode"]);
							sUpdate = "Delete From  WebUsers where EmployeeID='" + fs_SqlText(grdDetails.ActiveRow.Cells["ProductsEmployees"].Value) + "' AND Misc1='" + fs_SqlText(sWebAppCode) + "';";
							mdlGProc.gf_GenericNonQueryExecute(sUpdate);
						}

						// Clears the checkbox after either kind of removal, BQ included.
						if (string.Compare(grdDetails.ActiveCell.Column.Key, "ProductsEmployees") != 0) {
							//This part has been added to give the UI Checkbox as Uncheck
							grdDetails.ActiveCell.Value = false;
						}
					}
				}

			} catch (Exception ex) {
				// Reached when no cell is active, when the licence table is empty, or when the SQL
				// call throws. The cell's checkbox is left as it was when the exception happens
				// before the value is set.
				MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Binds cmbViewBy to six view choices built from the first custom employee and vendor
		/// labels. For example, with labels Employee and Vendor, the first entry reads "All
		/// Employees and Vendors" and the second reads "Employees Only".
		/// </summary>
		private void fp_FillCombos() {
			//Added For fill the combos
			string[] str_Array = { ("All " + mdlGProc.gs_Employee_CusLabels[0] + "s and " + mdlGProc.gs_Vendor_CusLabels[0] + "s"), mdlGProc.gs_Employee_CusLabels[0] + "s Only", mdlGProc.gs_Vendor_CusLabels[0] + "s Only", mdlGProc.gs_Employee_CusLabels[0] + " Groups", mdlGProc.gs_Vendor_CusLabels[0] + " Groups", 
		("All assigned " + mdlGProc.gs_Employee_CusLabels[0] + "s and " + mdlGProc.gs_Vendor_CusLabels[0] + "s")
	};
			cmbViewBy.DataSource = str_Array;
			UltraGridColumn GridCol;

			// A string array gives the combo's band a single column. That column is sized to the
			// combo's width and captioned View By.
			GridCol = this.cmbViewBy.DisplayLayout.Bands[0].Columns[0];
			GridCol.Width = this.cmbViewBy.Width;
			GridCol.Header.Caption = "View By";
			GridCol = null;
		}

		/// <summary>
		/// Applies the shared grid layout and colour scheme to the combo's dropdown. Any exception
		/// is discarded, so the combo still shows.
		/// </summary>
		private void cmbViewBy_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e) {

			try {
				mdlGProc.gp_SetGridlayout(e);
				mdlGProc.gp_SetColorScheme(sender, false, false, true, true, 10);
			} catch (Exception sEx) {
			}
		}

		/// <summary>
		/// Choosing a view calls ff_fillCombos, and any exception it throws is discarded.
		/// </summary>
		private void cmbViewBy_RowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e) {
			try {
				ff_fillCombos();

			} catch (Exception sEx) {
			}
		}

		/// <summary>
		/// Both grids pass their column chooser dialog by ref to the same shared customising
		/// routine.
		/// </summary>
		private void grdSummary_BeforeColumnChooserDisplayed(object sender, Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventArgs e) {
			mdlGProc.gp_CustomizeColChooserDialog(ref e);
		}

		private void grdDetails_BeforeColumnChooserDisplayed(object sender, Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventArgs e) {
			mdlGProc.gp_CustomizeColChooserDialog(ref e);
		}

		/// <summary>
		/// Checks the seven module columns AG, AS, BQ, CE, ET, PM and WS in turn. For each, it
		/// reads the registry value stored under the form key and the column code. TRUE hides the
		/// column and FALSE shows it, in any letter case. Any other value, including a missing one,
		/// leaves the column as it is. An exception stops the remaining columns and is discarded.
		/// </summary>
		private void fp_GetHiddenCols() {
			string sReg;
			string sForm;
			string sCol;

			try {
				//from registry check the columns are hidden or not
				//'For each column check registry
				sForm = "FRMUSERMANAGMENT";
				sCol = "AG";
				// Appending an empty string turns a null result into an empty string, so the empty
				// check also covers a missing value.
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["AG"].Hidden = true;

					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["AG"].Hidden = false;
					}
				}
				sForm = "FRMUSERMANAGMENT";
				sCol = "AS";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["AS"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["AS"].Hidden = false;
					}
				}

				sForm = "FRMUSERMANAGMENT";
				sCol = "BQ";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["BQ"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["BQ"].Hidden = false;
					}
				}

				sForm = "FRMUSERMANAGMENT";
				sCol = "CE";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["CE"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["CE"].Hidden = false;
					}
				}

				sForm = "FRMUSERMANAGMENT";
				sCol = "ET";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["ET"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["ET"].Hidden = false;
					}
				}

				sForm = "FRMUSERMANAGMENT";
				sCol = "PM";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["PM"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["PM"].Hidden = false;
					}
				}
				sForm = "FRMUSERMANAGMENT";
				sCol = "WS";
				sReg = GetRegistrySettings.gf_GetRegistryPrefs(ref sForm, ref sCol) + "";
				if (string.Compare(sReg, "") != 0) {
					string strReVal = sReg.ToUpper();
					if (string.Compare(strReVal, "TRUE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["WS"].Hidden = true;
					} else if (string.Compare(strReVal, "FALSE") == 0) {
						this.grdDetails.DisplayLayout.Bands[0].Columns["WS"].Hidden = false;
					}
				}
			} catch (Exception ex) {
			}
		}

		/// <summary>
		/// Saves one value under root BQ80, the form's name and sKey, then returns the value
		/// unchanged. This lets callers save a property and assign it back in one expression. The
		/// name is passed by ref, and whatever comes back is written to this.Name.
		/// </summary>
		private object ff_SaveRegSetting(string sKey, object oValue) {
			string sRoot = "BQ80";
			string sName = this.Name;
			mdlRegistry.gf_SaveRegSetting(ref sRoot, ref sName, ref sKey, ref oValue);
			this.Name = sName;
			return oValue;
		}

		/// <summary>
		/// Saves the form's state to the registry as it closes. A minimized window is first set to
		/// normal, so the geometry saved is that of the normal window. Any exception stops the
		/// remaining saves and is discarded.
		/// </summary>
		private void frmUserManagment_Closed(object sender, System.EventArgs e) {
			try {
				if (this.WindowState == System.Windows.Forms.FormWindowState.Minimized) this.WindowState = System.Windows.Forms.FormWindowState.Normal;

				//'If NOT minimized, save sizing info to regsitry
				if (this.WindowState != System.Windows.Forms.FormWindowState.Maximized) {
					//save Top
					this.Top = Conversions.ToInteger(ff_SaveRegSetting("Top", this.Top));
					//save Height
					this.Height = Conversions.ToInteger(ff_SaveRegSetting("Height", this.Height));
					//save Width
					this.Width = Conversions.ToInteger(ff_SaveRegSetting("Width", this.Width));
					//save Left
					this.Left = Conversions.ToInteger(ff_SaveRegSetting("Left", this.Left));
					//save State
					ff_SaveRegSetting("State", "0");
				} else {
					//save State
					//maximized
					ff_SaveRegSetting("State", "2");
				}

				//Autofit
				StateButtonTool btnAutofit = (StateButtonTool)this.TB.Tools["kAutofit"];
				// ff_SaveRegSetting returns its input, so each of these assignments puts the same
				// value back into the property.
				btnAutofit.Checked = Conversions.ToBoolean(ff_SaveRegSetting("AFC", btnAutofit.Checked));

				//toolbar docked position
				this.TB.Toolbars[0].DockedPosition = (DockedPosition)Conversions.ToInteger(ff_SaveRegSetting("DockedPosition", this.TB.Toolbars[0].DockedPosition));

				//Save Column Widths and hidden Cols
				UltraGridBand detailsBand = this.grdDetails.DisplayLayout.Bands[0];
				//Save the Hidden Status of the Columns
				detailsBand.Columns["BQ"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("BQ", detailsBand.Columns["BQ"].Hidden));
				// Each module column's Hidden flag is saved under its column code.
				detailsBand.Columns["WS"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("WS", detailsBand.Columns["WS"].Hidden));
				detailsBand.Columns["ET"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("ET", detailsBand.Columns["ET"].Hidden));
				detailsBand.Columns["AG"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("AG", detailsBand.Columns["AG"].Hidden));
				detailsBand.Columns["CE"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("CE", detailsBand.Columns["CE"].Hidden));
				detailsBand.Columns["PM"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("PM", detailsBand.Columns["PM"].Hidden));
				detailsBand.Columns["AS"].Hidden = Conversions.ToBoolean(ff_SaveRegSetting("AS", detailsBand.Columns["AS"].Hidden));

				//Save Column Widths and Positions
				Form frmThis = this;
				UltraGrid grdThis = grdDetails;
				// The column count is narrowed to short for the registry helpers. Widths, row
				// heights and positions are saved for grdDetails, and then the same three calls
				// run for grdSummary.
				short iColCount = Convert.ToInt16(grdDetails.DisplayLayout.Bands[0].Columns.Count);
				GetRegistrySettings.gp_RegistrySetColWidths(ref frmThis, ref grdThis, ref iColCount);
				// The grid is passed by ref, so the reference handed back is assigned to the field
				// again.
				grdDetails = grdThis;
				//set row heights
				frmThis = this;
				grdThis = grdDetails;
				mdlRegistry.gp_RegistrySetRowHeight(ref frmThis, ref grdThis);
				grdDetails = grdThis;
				//set column positions
				frmThis = this;
				grdThis = grdDetails;
				iColCount = Convert.ToInt16(grdDetails.DisplayLayout.Bands[0].Columns.Count);
				mdlRegistry.gp_RegistrySetColPos(ref frmThis, ref grdThis, ref iColCount);
				grdDetails = grdThis;

				frmThis = this;
				grdThis = grdSummary;
				iColCount = Convert.ToInt16(grdSummary.DisplayLayout.Bands[0].Columns.Count);
				GetRegistrySettings.gp_RegistrySetColWidths(ref frmThis, ref grdThis, ref iColCount);
				grdSummary = grdThis;
				//set row heights
				frmThis = this;
				grdThis = grdSummary;
				mdlRegistry.gp_RegistrySetRowHeight(ref frmThis, ref grdThis);
				grdSummary = grdThis;
				//set column positions
				frmThis = this;
				grdThis = grdSummary;
				iColCount = Convert.ToInt16(grdSummary.DisplayLayout.Bands[0].Columns.Count);
				mdlRegistry.gp_RegistrySetColPos(ref frmThis, ref grdThis, ref iColCount);
				grdSummary = grdThis;



				// Combo text is saved only when it is not blank, so an empty combo leaves the last
				// saved choice in place.
				if (!cmbViewBy.Text.Trim().Equals("")) {
					ff_SaveRegSetting("CMBVIEWBY", cmbViewBy.Text.Trim());
				}


				if (!cmbEmpfrom.Text.Trim().Equals("")) {
					ff_SaveRegSetting("CMBEMPFROM", cmbEmpfrom.Text.Trim());
				}


				if (!cmbTo.Text.Trim().Equals("")) {
					ff_SaveRegSetting("CMBTO", cmbTo.Text.Trim());
				}

				//Save sorts to reg
				mdlGProc.gp_SaveComboSort(this.cmbEmpfrom, this.Name);
				mdlGProc.gp_SaveComboSort(this.cmbTo, this.Name);

				//save autofitcolumns 
				btnAutofit = (StateButtonTool)this.TB.Tools["kAutofit"];
				// The kAutofit state is saved a second time under AFCGRDDETAILS, with the same
				// checked value that was stored under AFC.
				btnAutofit.Checked = Conversions.ToBoolean(ff_SaveRegSetting("AFCGRDDETAILS", btnAutofit.Checked));

				// save active only user checkbox preference
				if (chkActiveOnly.Checked == true) ff_SaveRegSetting("chkActiveOnly", "1"); else ff_SaveRegSetting("chkActiveOnly", "0");

			} catch (Exception ex) {
			}
		}
	}
}
