using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>How the chart's items show in the legend.</summary>
	public class LegendItemAttributes
	{
		public LegendItemAttributes() { Visible = true; }
		public bool Visible { get; set; }
		public bool Inverted { get; set; }
		public Color TextColor { get; set; }
		public FontStyle FontStyle { get; set; }
	}

	/// <summary>Legend attributes by the collection of items they apply to.</summary>
	public class LegendItemAttributesCollection
	{
		readonly Hashtable items = new Hashtable();
		IAmbient ambient;

		public LegendItemAttributesCollection() { }
		internal LegendItemAttributesCollection(IAmbient ambient) { this.ambient = ambient; }

		public LegendItemAttributes this[object items]
		{
			get { return (LegendItemAttributes)this.items[items]; }
			set {
				this.items[items] = value;
				if (ambient != null)
					ambient.Repaint(RepaintFlags.UpdateLegend | RepaintFlags.Layout);
			}
		}

		internal LegendItemAttributes Lookup(object items) { return (LegendItemAttributes)this.items[items]; }
		internal LegendItemAttributes Lookup(object items, int index) { return Lookup(items); }
		internal IComparer GetComparer() { return null; }
	}

	/// <summary>An item added to the legend: its text and colour.</summary>
	public class CustomLegendItem
	{
		public string Text { get; set; }
		public Color Color { get; set; }
	}

	public class CustomLegendItemCollection : LabelAwareCollection
	{
		public CustomLegendItemCollection() : base(null, true, RepaintFlags.UpdateLegend | RepaintFlags.Layout) { }
		internal CustomLegendItemCollection(IAmbient ambient) : base(ambient, true, RepaintFlags.UpdateLegend | RepaintFlags.Layout) { }

		protected override object NewItem() { return new CustomLegendItem(); }
		protected override string GetLabel(int index) { return this[index].Text; }
		public new CustomLegendItem this[int index] { get { return (CustomLegendItem)base[index]; } }
		public int Add(CustomLegendItem item) { return base.Add(item); }
	}

	/// <summary>How fast highlighting follows the mouse.</summary>
	public enum HighlightSpeed
	{
		Normal = 2,
		Fast = 1,
		Fastest = 0,
		Slow = 4
	}

	public enum DataGridHighlightStyle
	{
		None,
		Series,
		Point
	}

	/// <summary>How the data grid highlights cells.</summary>
	public class DataGridHighlight
	{
		public DataGridHighlightStyle DataCells { get; set; }
	}

	/// <summary>A cell of the data grid: its colours.</summary>
	public class DataGridCell
	{
		public Color BackColor { get; set; }
		public Color TextColor { get; set; }
	}

	/// <summary>The grid showing the chart's values under it.</summary>
	public class DataGrid
	{
		readonly Chart chart;
		readonly Hashtable cells = new Hashtable();
		readonly DataGridHighlight highlight = new DataGridHighlight();
		bool visible;

		internal DataGrid(Chart chart) { this.chart = chart; }

		public bool Visible { get { return visible; } set { visible = value; chart.Repaint(RepaintFlags.Layout); } }
		public bool ReadOnly { get; set; }
		public bool ShowMarkers { get; set; }
		public bool XValuesAsHeaders { get; set; }
		public DataGridHighlight Highlight { get { return highlight; } }

		/// <summary>The cell of a row (a series).</summary>
		public DataGridCell Cells(int row)
		{
			DataGridCell cell = (DataGridCell)cells[row];
			if (cell == null)
				cells[row] = cell = new DataGridCell();
			return cell;
		}
	}

	/// <summary>A change the user made through the chart's own user interface.</summary>
	public class ChangedByUserEventArgs : EventArgs
	{
		public ChangedByUserEventArgs(object target) { Target = target; }
		public object Target { get; private set; }
	}

	/// <summary>The text of an axis label, which handlers may replace.</summary>
	public class AxisLabelEventArgs : EventArgs
	{
		public AxisLabelEventArgs(Axis axis, string text, double value)
		{
			Axis = axis;
			Text = text;
			Value = value;
		}

		public Axis Axis { get; private set; }
		public string Text { get; set; }
		public double Value { get; private set; }
	}

	/// <summary>A command the chart ran from its own toolbar or menus.</summary>
	public class CommandUIEventArgs : EventArgs
	{
		public CommandUIEventArgs(int command) { Command = command; }
		public int Command { get; private set; }
		public bool Handled { get; set; }
	}

	public delegate void ChangedByUserEventHandler(object sender, ChangedByUserEventArgs e);
	public delegate void AxisLabelEventHandler(object sender, AxisLabelEventArgs e);
	public delegate void CommandUIEventHandler(object sender, CommandUIEventArgs e);

	/// <summary>The chart's public members that its hosts use.</summary>
	public partial class Chart
	{
		DataGrid dataGridBar;
		ToolBar toolBar;
		CultureInfo culture;

		/// <summary>Whether the user can drag points to change their values.</summary>
		public bool AllowDrag { get; set; } = true;

		/// <summary>The culture the chart formats and parses values in.</summary>
		public CultureInfo Culture
		{
			get { return culture ?? CultureInfo.CurrentCulture; }
			set { culture = value; Repaint(RepaintFlags.Layout); }
		}

		public DataGrid DataGrid
		{
			get {
				if (dataGridBar == null)
					dataGridBar = new DataGrid(this);
				return dataGridBar;
			}
		}

		public ToolBar ToolBar
		{
			get {
				if (toolBar == null) {
					toolBar = new ToolBar();
					toolBar.Visible = false;
				}
				return toolBar;
			}
		}

		/// <summary>The chart's background (an adornment such as a solid or gradient fill).</summary>
		public new IAdornment Background
		{
			get { return frame.Background; }
			set { SetBackgroundAdornment(value); }
		}

		/// <summary>The chart's border (an adornment).</summary>
		public new IAdornment Border
		{
			get { return frame.Border; }
			set { SetBorderAdornment(value); }
		}

		public event ChangedByUserEventHandler ChangedByUser;
		public event AxisLabelEventHandler GetAxisLabel;
		public event CommandUIEventHandler InternalCommand;

		internal void OnChangedByUser(ChangedByUserEventArgs e)
		{
			Dirty = true;
			if (ChangedByUser != null)
				ChangedByUser(this, e);
		}

		/// <summary>The text an axis label shows, after the host's handlers (axes with Notify set).</summary>
		internal string OnGetAxisLabel(Axis axis, string text, double value)
		{
			if (GetAxisLabel == null || !axis.Notify)
				return text;
			AxisLabelEventArgs e = new AxisLabelEventArgs(axis, text, value);
			GetAxisLabel(this, e);
			return e.Text;
		}

		internal bool OnInternalCommand(int command)
		{
			if (InternalCommand == null)
				return false;
			CommandUIEventArgs e = new CommandUIEventArgs(command);
			InternalCommand(this, e);
			return e.Handled;
		}

		/// <summary>Puts the chart back to a new chart's state: no data, series, titles or settings.</summary>
		public void Reset()
		{
			BeginUpdate();
			dataValues.Clear();
			seriesAttributes.ClearCount();
			titles.ClearCount();
			axisX.Labels.Clear();
			AllSeries.Gallery = Gallery.Lines;
			EndUpdate();
		}
	}
}

namespace DravoTec.WinForms.Adornments
{
	/// <summary>A background filled with one colour.</summary>
	public class SolidBackground : GradientBackground
	{
		public SolidBackground() : base(GradientType.None) { }
		public Color Color { get { return ColorFrom; } set { ColorFrom = value; } }
	}
}
