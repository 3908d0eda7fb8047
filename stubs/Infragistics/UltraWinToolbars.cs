// Stand-in for Infragistics.Win.UltraWinToolbars (UltraToolbarsManager, UltraToolbar,
// StateButtonTool), part of the Infragistics NetAdvantage control suite, which can't be had.
// A small working replacement built on ToolStrip, holding only the members that ValleNex calls.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars {
	public enum DockedPosition { Top, Bottom, Left, Right, Floating }

	public class ToolBase {
		internal readonly ToolStripButton item = new ToolStripButton();
		public ToolBase(string key) { Key = key; item.Text = key; }
		public string Key { get; }
		public string Caption { get { return item.Text; } set { item.Text = value; } }
	}

	/// <summary>A button that stays pressed (Checked) until clicked again.</summary>
	public class StateButtonTool : ToolBase {
		public StateButtonTool(string key) : base(key) { item.CheckOnClick = true; }
		public bool Checked { get { return item.Checked; } set { item.Checked = value; } }
	}

	public class ToolsCollection {
		private readonly List<ToolBase> tools = new List<ToolBase>();
		private readonly UltraToolbar owner;
		internal ToolsCollection(UltraToolbar owner) { this.owner = owner; }
		public ToolBase this[string key] { get { return tools.Find(t => t.Key == key); } }
		public void Add(ToolBase tool) { tools.Add(tool); }
		/// <summary>Puts the manager's tool of that key on this toolbar.</summary>
		public void AddTool(string key) { var tool = owner.manager.Tools[key]; owner.strip.Items.Add(tool.item); }
	}

	public class UltraToolbar {
		internal UltraToolbarsManager manager;
		/// <summary>
		/// AddTool puts the tool's own ToolStripButton on this strip, and a WinForms item can
		/// belong to only one ToolStrip, so adding the same key to a second toolbar moves the
		/// button off the first; Infragistics instead gives each toolbar its own instance of a
		/// shared tool.
		/// </summary>
		internal readonly ToolStrip strip = new ToolStrip();
		public UltraToolbar(string key) { strip.Name = key; Tools = new ToolsCollection(this); }
		public ToolsCollection Tools { get; }
		public DockedPosition DockedPosition {
			get {
				switch (strip.Dock) {
					case DockStyle.Bottom: return DockedPosition.Bottom;
					case DockStyle.Left: return DockedPosition.Left;
					case DockStyle.Right: return DockedPosition.Right;
					case DockStyle.None: return DockedPosition.Floating;
					default: return DockedPosition.Top;
				}
			}
			set {
				strip.Dock = value == DockedPosition.Bottom ? DockStyle.Bottom : value == DockedPosition.Left ? DockStyle.Left
					: value == DockedPosition.Right ? DockStyle.Right : value == DockedPosition.Floating ? DockStyle.None : DockStyle.Top;
			}
		}
	}

	public class ToolbarsCollection {
		private readonly List<UltraToolbar> bars = new List<UltraToolbar>();
		private readonly UltraToolbarsManager manager;
		internal ToolbarsCollection(UltraToolbarsManager manager) { this.manager = manager; }
		public UltraToolbar this[int index] { get { return bars[index]; } }
		public void Add(UltraToolbar bar) { bar.manager = manager; bars.Add(bar); manager.Dock(bar); }
		internal IEnumerable<UltraToolbar> All { get { return bars; } }
	}

	/// <summary>Holds the tools and shows each toolbar as a ToolStrip on the form given as
	/// DockWithinContainer.</summary>
	public class UltraToolbarsManager : Component {
		public UltraToolbarsManager(IContainer container) {
			container?.Add(this);
			Tools = new ToolsCollection(null);
			Toolbars = new ToolbarsCollection(this);
		}
		public ToolsCollection Tools { get; }
		public ToolbarsCollection Toolbars { get; }
		private Control container;
		public Control DockWithinContainer {
			get { return container; }
			set { container = value; foreach (UltraToolbar bar in Toolbars.All) Dock(bar); }
		}
		internal void Dock(UltraToolbar bar) {
			if (container != null && bar.strip.Parent != container) container.Controls.Add(bar.strip);
		}
	}
}
