using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Microsoft.Win32;

namespace ValleNex {
	/// <summary>
	/// Reads and saves a form's preferences under HKEY_CURRENT_USER\Software\BQ80\form.
	/// </summary>
	public static class GetRegistrySettings {
		/// <summary>The saved value of sKey for form sForm, or null when none is saved.</summary>
		public static string gf_GetRegistryPrefs(ref string sForm, ref string sKey) {
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\BQ80\" + sForm)) {
				return key == null ? null : Convert.ToString(key.GetValue(sKey));
			}
		}

		/// <summary>Saves the width of the first iColCount columns as the grid's name, the
		/// column's key and "Width".</summary>
		public static void gp_RegistrySetColWidths(ref Form frm, ref UltraGrid grd, ref short iColCount) {
			string sRoot = "BQ80", sSection = frm.Name, sKey;
			object oValue;
			for (int i = 0; i < iColCount; i++) {
				UltraGridColumn col = grd.DisplayLayout.Bands[0].Columns[i];
				sKey = grd.Name + col.Key + "Width";
				oValue = col.Width;
				mdlRegistry.gf_SaveRegSetting(ref sRoot, ref sSection, ref sKey, ref oValue);
			}
		}
	}
}
