// Stand-in for Infragistics.Win.UltraWinGrid (UltraGrid, UltraCombo and their layout, band,
// column, row and cell objects), part of the Infragistics NetAdvantage control suite, which
// can't be had. Small working replacements built on DataGridView and ComboBox, holding only
// the members that ValleNex calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Infragistics.Win {
	public enum DefaultableBoolean { Default, True, False }
}

namespace Infragistics.Win.UltraWinGrid {
	public enum SortIndicator { None, Ascending, Descending }
	public enum Activation { AllowEdit, NoEdit }
	public enum RowSelectorHeaderStyle { Default, ColumnChooserButton }

	public class ColumnHeader {
		private readonly UltraGridColumn col;
		internal ColumnHeader(UltraGridColumn col) { this.col = col; }
		public string Caption {
			get { return col.grid != null ? col.grid.Columns[col.Key].HeaderText : col.caption; }
			set { if (col.grid != null) col.grid.Columns[col.Key].HeaderText = value; else col.caption = value; }
		}
		/// <summary>
		/// For a combo's column, position is never assigned, so every column reads 0 here, unlike
		/// Infragistics, where VisiblePosition gives the column's place in the list.
		/// </summary>
		public int VisiblePosition {
			get { return col.grid != null ? col.grid.Columns[col.Key].DisplayIndex : col.position; }
		}
	}

	/// <summary>A column: of a DataGridView (grid) or of a combo's list (values kept here).</summary>
	public class UltraGridColumn {
		internal readonly DataGridView grid;
		internal string caption;
		internal int width = 100, position;
		internal bool hidden;
		public string Key { get; }
		internal UltraGridColumn(DataGridView grid, string key) { this.grid = grid; Key = key; caption = key; }
		public ColumnHeader Header { get { return new ColumnHeader(this); } }
		public bool Hidden {
			get { return grid != null ? !grid.Columns[Key].Visible : hidden; }
			set { if (grid != null) grid.Columns[Key].Visible = !value; else hidden = value; }
		}
		public int Width {
			get { return grid != null ? grid.Columns[Key].Width : width; }
			set { if (grid != null) grid.Columns[Key].Width = value; else width = value; }
		}
		public Activation CellActivation {
			get { return grid != null && grid.Columns[Key].ReadOnly ? Activation.NoEdit : Activation.AllowEdit; }
			set { if (grid != null) grid.Columns[Key].ReadOnly = value != Activation.AllowEdit; }
		}
		/// <summary>A combo's list is not sorted; a grid sorts on a header click.</summary>
		public SortIndicator SortIndicator {
			get {
				if (grid == null || grid.SortedColumn == null || grid.SortedColumn.Name != Key) return SortIndicator.None;
				return grid.SortOrder == SortOrder.Descending ? SortIndicator.Descending : SortIndicator.Ascending;
			}
		}
	}

	public class ColumnsCollection : IEnumerable {
		private readonly List<UltraGridColumn> cols;
		internal ColumnsCollection(List<UltraGridColumn> cols) { this.cols = cols; }
		public int Count { get { return cols.Count; } }
		public UltraGridColumn this[int index] { get { return cols[index]; } }
		public UltraGridColumn this[string key] {
			get {
				foreach (UltraGridColumn c in cols) if (string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)) return c;
				throw new ArgumentException("Key not found: " + key);
			}
		}
		public IEnumerator GetEnumerator() { return cols.GetEnumerator(); }
	}

	public class UltraGridBand {
		private readonly Func<List<UltraGridColumn>> columns;
		internal UltraGridBand(Func<List<UltraGridColumn>> columns) { this.columns = columns; }
		public ColumnsCollection Columns { get { return new ColumnsCollection(columns()); } }
		public ColumnsCollection SortedColumns {
			get { return new ColumnsCollection(columns().FindAll(c => c.SortIndicator == SortIndicator.Ascending || c.SortIndicator == SortIndicator.Descending)); }
		}
	}

	public class BandsCollection {
		private readonly UltraGridBand band;
		internal BandsCollection(UltraGridBand band) { this.band = band; }
		/// <summary>
		/// Only band 0 exists in this stub; an Infragistics grid bound to related tables has one
		/// band for each level.
		/// </summary>
		public UltraGridBand this[int index] { get { if (index != 0) throw new ArgumentOutOfRangeException("index"); return band; } }
	}

	public class UltraGridOverride {
		private readonly DataGridView grid;
		internal UltraGridOverride(DataGridView grid) { this.grid = grid; }
		private DefaultableBoolean allowUpdate;
		public DefaultableBoolean AllowUpdate {
			get { return allowUpdate; }
			set { allowUpdate = value; if (grid != null) grid.ReadOnly = value == DefaultableBoolean.False; }
		}
		public int DefaultRowHeight { get { return grid.RowTemplate.Height; } }
		public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }
	}

	public class UltraGridLayout {
		internal UltraGridLayout(DataGridView grid, Func<List<UltraGridColumn>> columns) {
			Bands = new BandsCollection(new UltraGridBand(columns));
			Override = new UltraGridOverride(grid);
		}
		public BandsCollection Bands { get; }
		public UltraGridOverride Override { get; }
	}

	public class UltraGridCell {
		internal readonly DataGridViewCell cell;
		internal UltraGridCell(DataGridViewCell cell) { this.cell = cell; }
		public UltraGridColumn Column { get { return new UltraGridColumn(cell.DataGridView, cell.OwningColumn.Name); } }
		public object Value { get { return cell.Value; } set { cell.Value = value; } }
		/// <summary>The text being edited (the new value while the cell changes).</summary>
		public string Text { get { return Convert.ToString(cell.EditedFormattedValue); } }
	}

	public class CellsCollection {
		private readonly DataGridViewRow row;
		internal CellsCollection(DataGridViewRow row) { this.row = row; }
		public UltraGridCell this[string key] { get { return new UltraGridCell(row.Cells[key]); } }
	}

	/// <summary>A row of a grid (its DataGridViewRow) or of a combo's list (its index only).</summary>
	public class UltraGridRow {
		internal readonly DataGridViewRow row;
		private readonly int index;
		internal UltraGridRow(DataGridViewRow row) { this.row = row; }
		internal UltraGridRow(int index) { this.index = index; }
		public CellsCollection Cells { get { return new CellsCollection(row); } }
		public int Index { get { return row != null ? row.Index : index; } }
	}

	public class InitializeLayoutEventArgs : EventArgs {
		public InitializeLayoutEventArgs(UltraGridLayout layout) { Layout = layout; }
		public UltraGridLayout Layout { get; }
	}
	public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);

	public class RowSelectedEventArgs : EventArgs {
		public RowSelectedEventArgs(UltraGridRow row) { Row = row; }
		public UltraGridRow Row { get; }
	}
	public delegate void RowSelectedEventHandler(object sender, RowSelectedEventArgs e);

	public class CellEventArgs : EventArgs {
		public CellEventArgs(UltraGridCell cell) { Cell = cell; }
		public UltraGridCell Cell { get; }
	}
	public delegate void CellEventHandler(object sender, CellEventArgs e);

	/// <summary>The dialog listing the columns, each checked while shown.</summary>
	public class ColumnChooserDialog : Form {
		public readonly CheckedListBox List = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
		public ColumnChooserDialog() { Controls.Add(List); Width = 220; Height = 260; }
	}

	public class BeforeColumnChooserDisplayedEventArgs : CancelEventArgs {
		public BeforeColumnChooserDisplayedEventArgs(ColumnChooserDialog dialog) { Dialog = dialog; }
		public ColumnChooserDialog Dialog { get; }
	}
	public delegate void BeforeColumnChooserDisplayedEventHandler(object sender, BeforeColumnChooserDisplayedEventArgs e);

	/// <summary>The grid: a DataGridView. A check box cell raises CellChange as it is clicked;
	/// the top left header opens the column chooser when the row selector header asks for it.</summary>
	public class UltraGrid : DataGridView {
		public UltraGrid() {
			AllowUserToAddRows = false;
			AllowUserToDeleteRows = false;
			DisplayLayout = new UltraGridLayout(this, GridColumns);
		}
		private List<UltraGridColumn> GridColumns() {
			var list = new List<UltraGridColumn>();
			foreach (DataGridViewColumn c in Columns) list.Add(new UltraGridColumn(this, c.Name));
			return list;
		}
		public UltraGridLayout DisplayLayout { get; }
		public UltraGridCell ActiveCell {
			get { return CurrentCell == null ? null : new UltraGridCell(CurrentCell); }
			set { CurrentCell = value == null ? null : value.cell; }
		}
		public UltraGridRow ActiveRow { get { return CurrentRow == null ? null : new UltraGridRow(CurrentRow); } }

		public event CellEventHandler CellChange;
		public event BeforeColumnChooserDisplayedEventHandler BeforeColumnChooserDisplayed;

		// A click on a check box toggles its edited value; CellChange then sees the new value
		// as the cell's Text, and the edit is kept.
		protected override void OnCellContentClick(DataGridViewCellEventArgs e) {
			base.OnCellContentClick(e);
			if (e.RowIndex >= 0 && CurrentCell is DataGridViewCheckBoxCell && !CurrentCell.ReadOnly) {
				CellChange?.Invoke(this, new CellEventArgs(new UltraGridCell(CurrentCell)));
				CommitEdit(DataGridViewDataErrorContexts.Commit);
				EndEdit();
			}
		}

		protected override void OnMouseClick(MouseEventArgs e) {
			base.OnMouseClick(e);
			if (HitTest(e.X, e.Y).Type == DataGridViewHitTestType.TopLeftHeader && DisplayLayout.Override.RowSelectorHeaderStyle == RowSelectorHeaderStyle.ColumnChooserButton)
				ShowColumnChooser();
		}

		private void ShowColumnChooser() {
			var dialog = new ColumnChooserDialog();
			var e = new BeforeColumnChooserDisplayedEventArgs(dialog);
			BeforeColumnChooserDisplayed?.Invoke(this, e);
			if (e.Cancel) return;
			foreach (DataGridViewColumn c in Columns) dialog.List.Items.Add(c.Name, c.Visible);
			dialog.ShowDialog(FindForm());
			for (int i = 0; i < dialog.List.Items.Count; i++) Columns[i].Visible = dialog.List.GetItemChecked(i);
		}
	}

	/// <summary>The drop-down: a ComboBox whose list columns come from its data source; the
	/// first column is shown. Picking a row raises RowSelected.</summary>
	public class UltraCombo : ComboBox {
		private readonly List<UltraGridColumn> cols = new List<UltraGridColumn>();
		public UltraCombo() {
			DropDownStyle = ComboBoxStyle.DropDownList;
			DisplayLayout = new UltraGridLayout(null, () => cols);
		}
		public UltraGridLayout DisplayLayout { get; }
		public event InitializeLayoutEventHandler InitializeLayout;
		public event RowSelectedEventHandler RowSelected;

		public new object DataSource {
			get { return base.DataSource; }
			set {
				cols.Clear();
				var table = value as DataTable;
				if (table != null) {
					foreach (DataColumn c in table.Columns) cols.Add(new UltraGridColumn(null, c.ColumnName));
					DisplayMember = ValueMember = table.Columns[0].ColumnName;
				} else {
					cols.Add(new UltraGridColumn(null, "Value"));
				}
				InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
				base.DataSource = value;
			}
		}

		protected override void OnSelectedIndexChanged(EventArgs e) {
			base.OnSelectedIndexChanged(e);
			if (SelectedIndex >= 0) RowSelected?.Invoke(this, new RowSelectedEventArgs(SelectedRow));
		}

		public UltraGridRow SelectedRow { get { return SelectedIndex < 0 ? null : new UltraGridRow(SelectedIndex); } }
	}
}
