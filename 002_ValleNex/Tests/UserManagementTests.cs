/*
 * Runs frmUserManagment against a PostgreSQL database that a setup script builds, and checks both
 * the grids and the database rows. For each test the constructor reloads testdata.sql, clears the
 * form's saved registry layout and opens the form with the fields the manager sets. The tests then
 * act on the private controls through reflection and check the grid cells and the database tables.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using Npgsql;
using Xunit;

namespace ValleNex.Tests {
	/// <summary>Creates the test database vallenex_test once (schema of the suite).</summary>
	public class DbFixture {
		/// <summary>
		/// The form gets this OLE DB style string, which mdlGProc.gf_Connection maps to Npgsql
		/// settings (Data Source, User ID, Password, Initial Catalog); the tests' own queries use
		/// PgConnectionString for the same database.
		/// </summary>
		public const string ConnectionString = "Provider=SQLOLEDB;Data Source=localhost;Initial Catalog=vallenex_test;User ID=VelroVioSQL;Password=YOUR_DB_PASSWORD";
		public const string PgConnectionString = "Host=localhost;Database=vallenex_test;Username=VelroVioSQL;Password=YOUR_DB_PASSWORD";

		/// <summary>The folder of the test assembly.</summary>
		public static readonly string Here = Path.GetDirectoryName(typeof(DbFixture).Assembly.Location);

		/// <summary>
		/// As an IClassFixture, one instance is built for the whole class, so the script runs once
		/// and not for each test.
		/// </summary>
		public DbFixture() {
			string dir = Here;
			while (!File.Exists(Path.Combine(dir, "001_GALNOREX", "db", "setup.sh"))) dir = Path.GetDirectoryName(dir);
			Process p = Process.Start(new ProcessStartInfo("bash", Path.Combine(dir, "001_GALNOREX", "db", "setup.sh") + " vallenex_test") { UseShellExecute = false });
			p.WaitForExit();
			if (p.ExitCode != 0) throw new Exception("setup.sh failed");
		}
	}

	/// <summary>
	/// Drives frmUserManagment (shown, as the manager shows it) through its own handlers and
	/// controls against vallenex_test; each test starts from testdata.sql and no saved layout.
	/// </summary>
	public class UserManagementTests : IClassFixture<DbFixture>, IDisposable {
		private frmUserManagment form;

		public UserManagementTests(DbFixture db) {
			// Resets the rows before every test, so writes made by an earlier test never carry
			// over.
			Query(File.ReadAllText(Path.Combine(DbFixture.Here, "testdata.sql")));
			// Passing false means no error when no layout is saved; clearing it stops columns
			// hidden in HiddenColumnsKeptAcrossOpenings from leaking into other tests.
			Registry.CurrentUser.DeleteSubKeyTree(@"Software\BQ80\frmUserManagment", false);
			form = Open();
		}

		public void Dispose() {
			// A test that reopens the form replaces this field, so only the latest form is closed
			// here.
			if (!form.IsDisposed) form.Close();
		}

		private static frmUserManagment Open() {
			frmUserManagment f = new frmUserManagment();
			f.connectionString = DbFixture.ConnectionString;
			f.gs_ProdCode = "WS";
			f.gs_prodVersion = "07";
			f.gsDwData = 6;
			f.gsHelpFilePath = "\\WEBSUITESERVERHELP.chm";
			f.gs_GroupHelpMapID = 6;
			// Show raises Load, which copies connectionString into mdlGProc and fills the combos
			// and grids, so every field above must be set first.
			f.Show();
			Application.DoEvents();
			return f;
		}

		private static object Query(string sql) {
			using (NpgsqlConnection cn = new NpgsqlConnection(DbFixture.PgConnectionString)) {
				cn.Open();
				// ExecuteScalar gives the first column of the first row: COUNT(*) comes back as a
				// long (1L), a smallint column as a short.
				return new NpgsqlCommand(sql, cn).ExecuteScalar();
			}
		}

		private T Control<T>(string name) {
			// Works because the designer fields are private instance fields; a misspelt name gives
			// null from GetField, and the cast or GetValue then throws.
			return (T)typeof(frmUserManagment).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
		}

		private DataGridView Details { get { return Control<DataGridView>("grdDetails"); } }

		private DataGridViewCell Cell(string empID, string module) {
			foreach (DataGridViewRow row in Details.Rows)
				if ((string)row.Cells["ProductsEmployees"].Value == empID) return row.Cells[module];
			return null;
		}

		/// <summary>Clicks a module's check box as a user does: the cell becomes active and the
		/// grid gets the click on its content.</summary>
		private void Click(string empID, string module) {
			DataGridViewCell cell = Cell(empID, module);
			// The grid's click override checks CurrentCell, not the event's indexes, so the cell
			// must be made current first.
			Details.CurrentCell = cell;
			typeof(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance | BindingFlags.NonPublic)
				.Invoke(Details, new object[] { new DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex) });
		}

		[Fact]
		public void OpensWithEmployeesByModules() {
			Assert.Equal(5, Details.Rows.Count);
			Assert.Equal(new object[] { false, true, true, false, false, false, true },
				new[] { "AG", "AS", "BQ", "CE", "ET", "PM", "WS" }.Select(m => Cell("E01", m).Value));
			DataGridView summary = Control<DataGridView>("grdSummary");
			// Row 0 holds the seats and row 1 the users, so WS is full at 2 of 2.
			Assert.Equal(2, summary.Rows[0].Cells["WS"].Value);
			Assert.Equal(2, summary.Rows[1].Cells["WS"].Value);
		}

		[Fact]
		public void GrantAndRevokeModules() {
			// The first two clicks give E02 the AS module as a WebUsers row with Misc1 'AS07E' and
			// take BQ from E01, setting BQUser to 0; clicking AS again removes it.
			Click("E02", "AS");
			Click("E01", "BQ");
			Assert.Equal(1L, Query("SELECT COUNT(*) FROM WebUsers WHERE EmployeeID = 'E02' AND Misc1 = 'AS07E'"));
			Assert.Equal((short)0, Query("SELECT BQUser FROM Employee WHERE EmployeeID = 'E01'"));
			Click("E02", "AS");
			Assert.Equal(0L, Query("SELECT COUNT(*) FROM WebUsers WHERE EmployeeID = 'E02'"));
		}

		/// <summary>Clicks a module's check box and closes the message box titled title that the
		/// click shows; false when none was shown.</summary>
		private bool ClickShowsBox(string empID, string module, string title) {
			bool shown = false;
			// A WinForms timer ticks on the UI thread while the message box's modal loop pumps
			// messages, so it can find the box by title and close it.
			Timer closer = new Timer { Interval = 200 };
			closer.Tick += (s, e) => {
				foreach (Form f in Application.OpenForms)
					if (f.Text == title) { shown = true; f.Close(); break; }
			};
			closer.Start();
			Click(empID, module);
			closer.Stop();
			return shown;
		}

		[Fact]
		public void SeatLimit_RefusesPastTheLicensedUsers() {
			// With WS at 2 of 2 seats, one more user is over the limit, so the test expects an
			// Information box and no row for E02.
			Assert.True(ClickShowsBox("E02", "WS", "Information"));
			Assert.Equal(0L, Query("SELECT COUNT(*) FROM WebUsers WHERE EmployeeID = 'E02'"));
		}

		[Fact]
		public void FailedUpdate_ShowsTheError() {
			// With the ET licence row deleted, the test expects an Error box and E03's one
			// WebUsers row to stay.
			Query("DELETE FROM BQLicense WHERE ProductCode = 'ET07E'");
			Assert.True(ClickShowsBox("E03", "ET", "Error"));
			Assert.Equal(1L, Query("SELECT COUNT(*) FROM WebUsers WHERE EmployeeID = 'E03'"));
		}

		[Fact]
		public void ViewByAndActiveOnly() {
			// ff_fillCombos keeps only vendors (IsSub -1) for index 2; Active only then drops
			// every row whose Status is set and is not Active.
			Control<ComboBox>("cmbViewBy").SelectedIndex = 2;
			Assert.Equal(new[] { "V01", "V02" }, Details.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["ProductsEmployees"].Value));
			Control<CheckBox>("chkActiveOnly").Checked = true;
			Assert.Equal(new[] { "V01" }, Details.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["ProductsEmployees"].Value));
		}

		[Fact]
		public void HiddenColumnsKeptAcrossOpenings() {
			Details.Columns["AS"].Visible = false;
			// Closing raises Closed, and the reopened form must read the hidden AS column back
			// from the registry.
			form.Close();
			form = Open();
			Assert.False(Details.Columns["AS"].Visible);
			Assert.True(Details.Columns["WS"].Visible);
		}
	}
}
