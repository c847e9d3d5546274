using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>How an axis formats its values: a number format, a date format or a custom one.</summary>
	public class ValueFormat : IPersistable, IRequiresAmbient
	{
		IAmbient ambient;
		AxisFormat format;
		int decimals = -1;
		string customFormat;

		public ValueFormat() { }
		internal ValueFormat(IAmbient ambient) { this.ambient = ambient; }

		void IRequiresAmbient.SetAmbient(IAmbient ambient) { this.ambient = ambient; }

		public AxisFormat Format { get { return format; } set { format = value; Repaint(); } }
		public int Decimals { get { return decimals; } set { decimals = value; Repaint(); } }
		public string CustomFormat { get { return customFormat; } set { customFormat = value; Repaint(); } }

		public CultureInfo Culture { get { return ambient != null ? ambient.Culture : CultureInfo.CurrentCulture; } }
		public bool IsDate { get { return format == AxisFormat.Date || format == AxisFormat.LongDate; } }
		public bool IsTime { get { return format == AxisFormat.Time; } }
		public bool IsDateTime { get { return format >= AxisFormat.Date; } }
		public bool IsPercentage { get { return format == AxisFormat.Percentage; } }

		void Repaint()
		{
			if (ambient != null)
				ambient.Repaint(RepaintFlags.Layout);
		}

		/// <summary>A value as the format shows it.</summary>
		public string FormatNumber(double value)
		{
			if (DataValues.IsNull(value))
				return string.Empty;
			CultureInfo ci = Culture;
			if (IsDateTime)
				return FormatDateTime(DateTime.FromOADate(value), ci);
			if (!string.IsNullOrEmpty(customFormat))
				return value.ToString(customFormat, ci);
			string d = decimals >= 0 ? decimals.ToString(CultureInfo.InvariantCulture) : string.Empty;
			switch (format) {
				case AxisFormat.Number: return value.ToString("N" + (d.Length == 0 ? "0" : d), ci);
				case AxisFormat.Currency: return value.ToString("C" + d, ci);
				case AxisFormat.Scientific: return value.ToString("E" + d, ci);
				case AxisFormat.Percentage: return value.ToString("P" + d, ci);
				default: return decimals >= 0 ? value.ToString("F" + d, ci) : value.ToString(ci);
			}
		}

		public string FormatString(double value) { return FormatNumber(value); }

		public string FormatDateTime(DateTime date, CultureInfo ci)
		{
			if (!string.IsNullOrEmpty(customFormat))
				return date.ToString(customFormat, ci);
			switch (format) {
				case AxisFormat.LongDate: return date.ToString("D", ci);
				case AxisFormat.Time: return date.ToString("t", ci);
				case AxisFormat.DateTime: return date.ToString("g", ci);
				default: return date.ToString("d", ci);
			}
		}

		/// <summary>Reads a value typed in this format.</summary>
		public double Parse(string text)
		{
			if (IsDateTime)
				return DateTime.Parse(text, Culture).ToOADate();
			return double.Parse(text.TrimEnd('%'), NumberStyles.Any, Culture);
		}

		public ValueFormat Clone()
		{
			return (ValueFormat)MemberwiseClone();
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			format = (AxisFormat)persist.Serialize("Format", format, AxisFormat.General);
			persist.Serialize("Decimals", ref decimals, -1);
			persist.Serialize("CustomFormat", ref customFormat);
		}
	}

	/// <summary>A grid line of an axis: visibility, colour, width, style and tick mark.</summary>
	public class GridLine : Line
	{
		public GridLine() : base(ElementColor.Axis) { Width = 1; }
		public TickMark TickMark { get; set; }
	}

	/// <summary>The major and minor grid lines of an axis and its interlacing.</summary>
	public class AxisGrids
	{
		readonly GridLine major = new GridLine(), minor = new GridLine();

		public AxisGrids() { minor.Visible = false; }

		public GridLine Major { get { return major; } }
		public GridLine Minor { get { return minor; } }
		public bool Interlaced { get; set; }
		public Color InterlacedColor { get; set; }
	}

	/// <summary>A section of an axis (a range drawn with its own attributes).</summary>
	public class AxisSection
	{
		public double From { get; set; }
		public double To { get; set; }
		public int Series { get; set; }
		internal bool m;
	}

	public class AxisSectionCollection : CollectionBase
	{
		public AxisSectionCollection() { }
		internal AxisSectionCollection(IAmbient ambient, Axis axis) { Axis = axis; }

		public Axis Axis { get; set; }
		public AxisSection this[int index] { get { return (AxisSection)List[index]; } }
		public int Add(AxisSection section) { return List.Add(section); }
	}

	/// <summary>Steps of an axis given by a list (each step its own size).</summary>
	internal sealed class CustomStepsProvider : IAxisScale
	{
		readonly Axis axis;
		readonly double[] steps;

		internal CustomStepsProvider(Axis axis, double[] steps)
		{
			this.axis = axis;
			this.steps = steps;
		}
	}

	/// <summary>A link of a title or object: the address it opens.</summary>
	public class Link : IPersistable
	{
		object owner;
		ILinkHost host;

		public Link() { }
		internal Link(object owner, IAmbient host, bool hasEvent) { this.owner = owner; this.host = host as ILinkHost; }

		public string Url { get; set; }

		internal void Init(object owner, IAmbient host)
		{
			this.owner = owner;
			this.host = host as ILinkHost;
		}

		/// <summary>Reads or writes a link, creating one when a stream holds it.</summary>
		internal static Link Deserialize(IPersistBase persist, Link link)
		{
			return (Link)persist.Serialize("Link", link, "Link", ObjFlags.None);
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			string url = Url;
			persist.Serialize("Url", ref url);
			Url = url;
		}
	}
}

namespace DravoTec.WinForms.Internal
{
	/// <summary>A colour that follows the chart's element colour until one is set.</summary>
	public class AmbientColor
	{
		readonly ElementColor element;
		Color color = Color.Empty;

		public AmbientColor(ElementColor element) { this.element = element; }

		public bool IsFromAmbient { get { return color.IsEmpty; } }
		public void Set(Color value) { color = value; }

		public Color Get(IAmbientDisplay ambient)
		{
			if (!color.IsEmpty || ambient == null)
				return color;
			return ambient.GetElementColor(element);
		}

		public void Serialize(string name, IPersistBase persist) { persist.Serialize(name, ref color); }
	}

	/// <summary>A font that follows the chart's font until one is set.</summary>
	public class AmbientFont : IDisposable
	{
		Font font;

		public bool IsFromAmbient { get { return font == null; } }
		public void Set(Font value) { font = value; }

		public Font Get(object ambient)
		{
			if (font != null)
				return font;
			IAmbient a = ambient as IAmbient;
			return a != null ? a.AmbientFont : Control.DefaultFont;
		}

		public void Serialize(string name, IPersistBase persist) { persist.Serialize(name, ref font); }
		public void Dispose() { font = null; }
	}

	/// <summary>Fills combo boxes and hooks drop-downs of the properties pages.</summary>
	internal static class ControlListExtensions
	{
		/// <summary>Fills a combo box with the names of an enumeration.</summary>
		internal static void SetList(this ComboBox combo, Type enumType)
		{
			combo.Items.Clear();
			foreach (string name in Enum.GetNames(enumType))
				combo.Items.Add(name);
		}

		/// <summary>Fills a combo box with the numbers from first to last.</summary>
		internal static void SetList(this ComboBox combo, int first, int last)
		{
			combo.Items.Clear();
			for (int i = first; i <= last; i++)
				combo.Items.Add(i.ToString(CultureInfo.CurrentCulture));
		}

		/// <summary>Fills a combo box with strings of the chart's table named by a mask and a number.</summary>
		internal static void SetList(this ComboBox combo, IAmbient ambient, string mask, int count)
		{
			combo.Items.Clear();
			for (int i = 0; i < count; i++)
				combo.Items.Add(ambient.GetStringFromTable(string.Format(CultureInfo.InvariantCulture, mask, i)));
		}

		internal static void AddSelectionChanged(this CommandDropDown dropDown, EventHandler handler) { dropDown.SelectionChanged += handler; }
	}
}
