using System;
using System.Data;
using Infragistics.Win.UltraWinGrid;

namespace ValleNex {
	public partial class frmUserManagment {
		// Set by the manager before the form is shown.
		public string connectionString = "";
		public string gs_ProdCode = "";
		public string gs_prodVersion = "";
		public int gsDwData;
		public string gsHelpFilePath = "";
		public int gs_GroupHelpMapID;

		/// <summary>The module columns of both grids, after ProductsEmployees.</summary>
		private static readonly string[] fs_Modules = { "AG", "AS", "BQ", "CE", "ET", "PM", "WS" };
		private DataTable fdt_Details;
		private DataTable fdt_Summary;

		private void frmUserManagment_Load(object sender, EventArgs e) {
			mdlGProc.gs_ConnectString = connectionString;
			fp_FillCombos();
			ff_fillCombos();
			fp_GetHiddenCols();
		}

		/// <summary>
		/// Counts one module's users (inumUserLicense: employees with BQUser -1 for BQ, else
		/// employees with a WebUsers row of one of the codes in sAppCds) and its seats
		/// (iNoOfUsers: the largest NumofUsers of those codes in the licence table). True when
		/// the users, plus one if bAddOne, stay within the seats.
		/// </summary>
		private bool ff_chknumOfUsers(string sAppCode, ref int inumUserLicense, ref int iNoOfUsers, bool bAddOne, string sAppCds) {
			string[] sCodes = sAppCds.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
			int iSeats;
			iNoOfUsers = 0;
			foreach (DataRow dr in mdlGProc.gf_GetTable("SELECT NumofUsers FROM BQLicense WHERE ProductCode = ANY(@p0)", (object)sCodes).Rows) {
				if (int.TryParse(Convert.ToString(dr["NumofUsers"]), out iSeats) && iSeats > iNoOfUsers) iNoOfUsers = iSeats;
			}
			if (string.Compare(sAppCode, "BQ") == 0) {
				inumUserLicense = Convert.ToInt32(mdlGProc.gf_GetTable("SELECT COUNT(*) FROM Employee WHERE BQUser = -1").Rows[0][0]);
			} else {
				inumUserLicense = Convert.ToInt32(mdlGProc.gf_GetTable("SELECT COUNT(DISTINCT EmployeeID) FROM WebUsers WHERE Misc1 = ANY(@p0)", (object)sCodes).Rows[0][0]);
			}
			return inumUserLicense + (bAddOne ? 1 : 0) <= iNoOfUsers;
		}

		/// <summary>The licence table's rows of one module: AppCode (the product code) and NumofUsers.</summary>
		private DataTable ff_GetLicTable(string sAppCode) {
			return mdlGProc.gf_GetTable("SELECT ProductCode AS AppCode, NumofUsers FROM BQLicense WHERE ProductCode LIKE @p0 ORDER BY ProductCode", sAppCode + "%");
		}

		/// <summary>
		/// Fills the From and To combos and both grids for the View By row picked (see
		/// fp_FillCombos for their order) and the Active only box. The group views list the
		/// groups in the combos and the members of any group in the grid.
		/// </summary>
		private void ff_fillCombos() {
			int iView = cmbViewBy.SelectedRow == null ? 0 : cmbViewBy.SelectedRow.Index;
			DataTable dtEmp = mdlGProc.gf_GetTable("SELECT EmployeeID, EmpFName, EmpLName, IsSub, Status, BQUser FROM Employee ORDER BY EmployeeID");
			DataTable dtWeb = mdlGProc.gf_GetTable("SELECT EmployeeID, Misc1 FROM WebUsers");
			DataTable dtGrp = mdlGProc.gf_GetTable("SELECT DISTINCT EmployeeID FROM EmployeeGroupDetail");
			DataTable dtList = new DataTable();
			dtList.Columns.Add("ID");
			dtList.Columns.Add("Name");

			if (fdt_Details == null) {
				fdt_Details = new DataTable();
				fdt_Details.Columns.Add("ProductsEmployees");
				foreach (string sMod in fs_Modules) fdt_Details.Columns.Add(sMod, typeof(bool));
				grdDetails.DataSource = fdt_Details;
				grdDetails.DisplayLayout.Bands[0].Columns["ProductsEmployees"].CellActivation = Activation.NoEdit;
			}
			fdt_Details.Rows.Clear();
			foreach (DataRow dr in dtEmp.Rows) {
				string sEmpID = Convert.ToString(dr["EmployeeID"]);
				bool bVendor = Convert.ToString(dr["IsSub"]) == "-1";
				string sStatus = Convert.ToString(dr["Status"]);
				if (chkActiveOnly.Checked && sStatus != "" && sStatus != "Active") continue;
				if ((iView == 1 || iView == 3) && bVendor) continue;
				if ((iView == 2 || iView == 4) && !bVendor) continue;
				if ((iView == 3 || iView == 4) && dtGrp.Select("EmployeeID = '" + sEmpID.Replace("'", "''") + "'").Length == 0) continue;

				DataRow drNew = fdt_Details.NewRow();
				drNew["ProductsEmployees"] = sEmpID;
				bool bAny = false;
				foreach (string sMod in fs_Modules) {
					bool bHas;
					if (sMod == "BQ") {
						bHas = Convert.ToString(dr["BQUser"]) == "-1";
					} else {
						bHas = false;
						foreach (DataRow drWeb in dtWeb.Rows) {
							if (Convert.ToString(drWeb["EmployeeID"]) == sEmpID && Convert.ToString(drWeb["Misc1"]).StartsWith(sMod, StringComparison.OrdinalIgnoreCase)) bHas = true;
						}
					}
					drNew[sMod] = bHas;
					bAny = bAny || bHas;
				}
				if (iView == 5 && !bAny) continue;
				fdt_Details.Rows.Add(drNew);
				if (iView != 3 && iView != 4) dtList.Rows.Add(sEmpID, (dr["EmpFName"] + " " + dr["EmpLName"]).Trim());
			}

			if (iView == 3 || iView == 4) {
				foreach (DataRow dr in mdlGProc.gf_GetTable("SELECT EGID, EGName FROM EmployeeGroup ORDER BY EGID").Rows) dtList.Rows.Add(dr["EGID"], dr["EGName"]);
			}
			cmbEmpfrom.DataSource = dtList;
			cmbTo.DataSource = dtList.Copy();
			if (dtList.Rows.Count > 0) cmbTo.Text = Convert.ToString(dtList.Rows[dtList.Rows.Count - 1]["ID"]);

			fp_FillSummary();
		}

		/// <summary>The summary grid: each module's seats and users, as the licence check counts them.</summary>
		private void fp_FillSummary() {
			if (fdt_Summary == null) {
				fdt_Summary = new DataTable();
				fdt_Summary.Columns.Add("ProductsEmployees");
				foreach (string sMod in fs_Modules) fdt_Summary.Columns.Add(sMod, typeof(int));
				grdSummary.DataSource = fdt_Summary;
			}
			fdt_Summary.Rows.Clear();
			DataRow drSeats = fdt_Summary.NewRow();
			DataRow drUsers = fdt_Summary.NewRow();
			drSeats["ProductsEmployees"] = "Number of authorized users";
			drUsers["ProductsEmployees"] = "Marked as users";
			foreach (string sMod in fs_Modules) {
				int iUsers = 0, iSeats = 0;
				ff_chknumOfUsers(sMod, ref iUsers, ref iSeats, false, mdlGProc.gp_GetProductFlavorCodes(sMod));
				drSeats[sMod] = iSeats;
				drUsers[sMod] = iUsers;
			}
			fdt_Summary.Rows.Add(drSeats);
			fdt_Summary.Rows.Add(drUsers);
		}

		/// <summary>A module's check box was clicked: assign when it became checked, else remove.</summary>
		private void grdDetails_CellChange(object sender, CellEventArgs e) {
			cmdGridDetailsUpdate(Convert.ToBoolean(e.Cell.Text));
			fp_FillSummary();
		}

		private void chkActiveOnly_CheckedChanged(object sender, EventArgs e) {
			ff_fillCombos();
		}
	}
}
