using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Microsoft.Win32;

namespace ValleNex {
	/// <summary>
	/// Saves settings under HKEY_CURRENT_USER\Software\root\section.
	/// </summary>
	public static class mdlRegistry {
		/// <summary>Saves the value as text; the value itself is left as it was.</summary>
		public static void gf_SaveRegSetting(ref string sRoot, ref string sSection, ref string sKey, ref object oValue) {
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\" + sRoot + @"\" + sSection)) {
				key.SetValue(sKey, Convert.ToString(oValue));
			}
		}

		/// <summary>Saves the grid's row height as its name plus "RowHeight".</summary>
		public static void gp_RegistrySetRowHeight(ref Form frm, ref UltraGrid grd) {
			string sRoot = "BQ80", sSection = frm.Name, sKey = grd.Name + "RowHeight";
			object oValue = grd.DisplayLayout.Override.DefaultRowHeight;
			gf_SaveRegSetting(ref sRoot, ref sSection, ref sKey, ref oValue);
		}

		/// <summary>Saves the place of the first iColCount columns as the grid's name, the
		/// column's key and "Pos".</summary>
		public static void gp_RegistrySetColPos(ref Form frm, ref UltraGrid grd, ref short iColCount) {
			string sRoot = "BQ80", sSection = frm.Name, sKey;
			object oValue;
			for (int i = 0; i < iColCount; i++) {
				UltraGridColumn col = grd.DisplayLayout.Bands[0].Columns[i];
				sKey = grd.Name + col.Key + "Pos";
				oValue = col.Header.VisiblePosition;
				gf_SaveRegSetting(ref sRoot, ref sSection, ref sKey, ref oValue);
			}
		}
	}
}
