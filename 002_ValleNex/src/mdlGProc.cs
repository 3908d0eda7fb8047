using System;
using System.Data;
using System.Data.Common;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Npgsql;

namespace ValleNex {
	/// <summary>
	/// Shared procedures of the user management form: database access, labels and grid looks.
	/// </summary>
	public static class mdlGProc {
		/// <summary>The OLE DB connection string that the manager handed the form.</summary>
		public static string gs_ConnectString = "";
		public static string[] gs_Employee_CusLabels = { "Employee" };
		public static string[] gs_Vendor_CusLabels = { "Vendor" };

		/// <summary>
		/// Opens a connection to the suite database (PostgreSQL stands in for SQL Server). Data
		/// Source, Initial Catalog, User ID and Password carry over; Integrated Security=SSPI
		/// connects over the local socket as the user running the program.
		/// </summary>
		public static NpgsqlConnection gf_Connection() {
			DbConnectionStringBuilder oOleDb = new DbConnectionStringBuilder { ConnectionString = gs_ConnectString };
			NpgsqlConnectionStringBuilder oPg = new NpgsqlConnectionStringBuilder();
			object oValue;
			if (oOleDb.TryGetValue("Integrated Security", out oValue) && string.Compare(Convert.ToString(oValue), "SSPI", true) == 0) {
				oPg.Host = "/var/run/postgresql";
				oPg.Username = Environment.UserName;
			} else {
				if (oOleDb.TryGetValue("Data Source", out oValue)) oPg.Host = Convert.ToString(oValue);
				if (oOleDb.TryGetValue("User ID", out oValue)) oPg.Username = Convert.ToString(oValue);
				if (oOleDb.TryGetValue("Password", out oValue)) oPg.Password = Convert.ToString(oValue);
			}
			if (oOleDb.TryGetValue("Initial Catalog", out oValue)) oPg.Database = Convert.ToString(oValue);
			NpgsqlConnection cn = new NpgsqlConnection(oPg.ConnectionString);
			cn.Open();
			return cn;
		}

		/// <summary>Runs the query (parameters @p0, @p1… in order) and returns its rows.</summary>
		public static DataTable gf_GetTable(string sSQL, params object[] oParams) {
			using (NpgsqlConnection cn = gf_Connection())
			using (NpgsqlCommand cmd = new NpgsqlCommand(sSQL, cn)) {
				for (int i = 0; i < oParams.Length; i++) cmd.Parameters.AddWithValue("p" + i, oParams[i]);
				DataTable dt = new DataTable();
				using (NpgsqlDataReader dr = cmd.ExecuteReader()) dt.Load(dr);
				return dt;
			}
		}

		/// <summary>Runs an update, insert or delete and returns the number of rows changed.</summary>
		public static int gf_GenericNonQueryExecute(string sSQL) {
			using (NpgsqlConnection cn = gf_Connection())
			using (NpgsqlCommand cmd = new NpgsqlCommand(sSQL, cn)) {
				return cmd.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// The licence table's product codes of one module (e.g. WS07E, WS07P for WS), joined
		/// with commas: users of any of them count against the same limit.
		/// </summary>
		public static string gp_GetProductFlavorCodes(string sAppCode) {
			DataTable dt = gf_GetTable("SELECT ProductCode FROM BQLicense WHERE ProductCode LIKE @p0 ORDER BY ProductCode", sAppCode + "%");
			string[] sCodes = new string[dt.Rows.Count];
			for (int i = 0; i < dt.Rows.Count; i++) sCodes[i] = Convert.ToString(dt.Rows[i]["ProductCode"]);
			return string.Join(",", sCodes);
		}

		/// <summary>The common layout of a grid or combo list: its rows are read only.</summary>
		public static void gp_SetGridlayout(InitializeLayoutEventArgs e) {
			e.Layout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
		}

		/// <summary>
		/// Colours and font of a grid or combo: bBoldFont, bItalicFont, bHeaderColor (header
		/// blue), bBackColor (light background), iFontSize in points.
		/// </summary>
		public static void gp_SetColorScheme(object oControl, bool bBoldFont, bool bItalicFont, bool bHeaderColor, bool bBackColor, int iFontSize) {
			Control ctl = (Control)oControl;
			FontStyle style = (bBoldFont ? FontStyle.Bold : FontStyle.Regular) | (bItalicFont ? FontStyle.Italic : FontStyle.Regular);
			ctl.Font = new Font(ctl.Font.FontFamily, iFontSize, style);
			if (bHeaderColor) ctl.ForeColor = Color.Navy;
			if (bBackColor) ctl.BackColor = Color.AliceBlue;
		}

		/// <summary>The column chooser's caption and place.</summary>
		public static void gp_CustomizeColChooserDialog(ref BeforeColumnChooserDisplayedEventArgs e) {
			e.Dialog.Text = "Show / Hide Columns";
			e.Dialog.StartPosition = FormStartPosition.CenterParent;
		}

		/// <summary>
		/// Saves the combo's sort (column key and direction, empty if unsorted) under the form's
		/// registry section, as the combo's name plus "Sort".
		/// </summary>
		public static void gp_SaveComboSort(UltraCombo cmb, string sForm) {
			string sRoot = "BQ80";
			string sKey = cmb.Name + "Sort";
			object oValue = "";
			foreach (UltraGridColumn col in cmb.DisplayLayout.Bands[0].SortedColumns) {
				oValue = col.Key + "," + col.SortIndicator.ToString();
				break;
			}
			mdlRegistry.gf_SaveRegSetting(ref sRoot, ref sForm, ref sKey, ref oValue);
		}
	}
}
