/*
 * Keeps chart attribute values (colour, gallery, markers, point labels, lines) at two levels.
 * AttributesBase holds the chart-wide values as plain fields, read and written by AttributeCode
 * through switch statements. PointAttributes stores only the codes that were explicitly set, in a
 * hashtable, and reads unset ones through the ambient's GlobalAttributes. SeriesAttributes adds
 * visibility, axes, pane and gallery objects, and defers to the chart's AllSeries when it has no
 * gallery type of its own. Setters ask the ambient to repaint, and serialization writes only the
 * codes a PointAttributes has set, using sentinel defaults to mean "not set".
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Internal
{
	/// <summary>The attributes a series or point can set, by code.</summary>
	public enum AttributeCode
	{
		/// <summary>
		/// SerializeAttributes walks these members in value order and uses each member's name as
		/// its persisted key, so renaming a member changes the stored name.
		/// </summary>
		Text,
		Color,
		AlternateColor,
		Pattern,
		FillMode,
		PointLabels_Visible,
		PointLabels_Font,
		PointLabels_TextColor,
		Link,
		Stacked,
		Gallery,
		BarShape,
		MarkerShape,
		MarkerSize,
		MarkerStep,
		Volume,
		Visible,
		AxisX,
		AxisY,
		Pane,
		/// <summary>
		/// AttributesBase has no case for Border or Line, so its GetAttribute returns null for them
		/// and its SetAttribute leaves every field unchanged.
		/// </summary>
		Border,
		Line,
		DelayedMultiMask
	}

	/// <summary>Which attributes some series set on their own.</summary>
	[Flags]
	public enum MultiFlag
	{
		/// <summary>
		/// Bits combine with OR. AttributeCodeToMultiFlag maps Gallery and Color to their own bits
		/// and every other code to Other.
		/// </summary>
		None = 0,
		Gallery = 0x1,
		Color = 0x2,
		Other = 0x4
	}

	/// <summary>Width, colour, dash and caps of a line or border, as the attributes store them.</summary>
	public class LineAttributes
	{
		public short width;
		public Color color;
		public DashStyle dashStyle;
		public LineCap startCap;
		public LineCap endCap;

		/// <summary>
		/// Only width, colour and dash style go through the persister, and the caps keep whatever
		/// values they already have. The persister handles direction through the ref parameters, so
		/// saving is not read here.
		/// </summary>
		public void Serialize(bool saving, IPersistBase persister)
		{
			persister.Serialize("Width", ref width, (short)1);
			persister.Serialize("Color", ref color);
			// The enum overload returns the value instead of taking a ref, so the result is cast
			// back and assigned.
			dashStyle = (DashStyle)persister.Serialize("Style", dashStyle, DashStyle.Solid);
		}
	}

	/// <summary>The point labels' font, colour and border as the attributes store them.</summary>
	public class PointLabelAttributes
	{
		public short borderWidth;
		public Font font;
		public Color textColor;
		public bool visible;

		public void Serialize(bool saving, IPersistBase persister)
		{
			// Border width is not persisted. Visible is persisted with a default of false.
			persister.Serialize("Visible", ref visible, false);
			persister.Serialize("TextColor", ref textColor);
			persister.Serialize("Font", ref font);
		}
	}

	/// <summary>
	/// The chart-wide attribute values: what every series paints with unless it sets its own.
	/// </summary>
	public class AttributesBase
	{
		public GlobalAttributes source;
		public Font markerFont;
		/// <summary>
		/// pointLabels, border and line are created with the object, so GetAttribute and
		/// SetAttribute can dereference pointLabels without a null check.
		/// </summary>
		public PointLabelAttributes pointLabels = new PointLabelAttributes();
		public Link link;
		public Gallery gallery = Gallery.Lines;
		public Axis axisX;
		public Axis axisY;
		public Pane pane;
		public AttributesFlags flags = AttributesFlags.Visible;
		public MultiFlag multiMask;
		/// <summary>
		/// Border width 1 and line width 2 match the widths that PointAttributes gives its lazily
		/// created Border and Line.
		/// </summary>
		public LineAttributes border = new LineAttributes { width = 1 };
		public BorderEffect borderEffect = BorderEffect.Dark;
		public LineAttributes line = new LineAttributes { width = 2 };
		public Color color;
		public Color alternateColor;
		public HatchStyle pattern;
		public FillMode fillMode;
		/// <summary>
		/// These defaults match the fallbacks in the PointAttributes getters. For example, with no
		/// ambient, MarkerSize reads 3 and Volume reads 75.
		/// </summary>
		public short volume = 75;
		public short markerSize = 3;
		public MarkerShape markerShape = MarkerShape.Marble;
		public short markerStep = 1;
		public BarShape barShape;
		public Image image;
		public Stacked stacked;
		public string text;
		public int galleryIndex;
		public IGalleryType galleryType;
		public IGalleryTypeEx galleryTypeEx;
		public GalleryProp typeProp;

		public bool IsFlag(AttributesFlags flag) { return (flags & flag) != 0; }

		/// <summary>How many series the gallery takes for one (e.g. high, low, close).</summary>
		public int GetReqSeries() { return galleryType == null ? 1 : Math.Max(1, galleryType.GetNumSeries(galleryIndex)); }

		/// <summary>
		/// Sets or clears only the given bits. For example, flags Visible|DrawLines with
		/// SetFlag(DrawLines, false) leaves Visible.
		/// </summary>
		public void SetFlag(AttributesFlags flag, bool value)
		{
			if (value)
				flags |= flag;
			else
				flags &= ~flag;
		}

		/// <summary>
		/// Stored as the DrawLines bit, not as a field of its own.
		/// </summary>
		public bool ConnectedMarkers
		{
			get { return IsFlag(AttributesFlags.DrawLines); }
			set { SetFlag(AttributesFlags.DrawLines, value); }
		}

		public object GetAttribute(AttributeCode code)
		{
			// Visible comes from a flag bit boxed as bool. The short fields come back boxed as
			// short, which is why the short setters convert.
			switch (code) {
				case AttributeCode.Text: return text;
				case AttributeCode.Color: return color;
				case AttributeCode.AlternateColor: return alternateColor;
				case AttributeCode.Pattern: return pattern;
				case AttributeCode.FillMode: return fillMode;
				case AttributeCode.PointLabels_Visible: return pointLabels.visible;
				case AttributeCode.PointLabels_Font: return pointLabels.font;
				case AttributeCode.PointLabels_TextColor: return pointLabels.textColor;
				case AttributeCode.Link: return link;
				case AttributeCode.Stacked: return stacked;
				case AttributeCode.Gallery: return gallery;
				case AttributeCode.BarShape: return barShape;
				case AttributeCode.MarkerShape: return markerShape;
				case AttributeCode.MarkerSize: return markerSize;
				case AttributeCode.MarkerStep: return markerStep;
				case AttributeCode.Volume: return volume;
				case AttributeCode.Visible: return IsFlag(AttributesFlags.Visible);
				case AttributeCode.AxisX: return axisX;
				case AttributeCode.AxisY: return axisY;
				case AttributeCode.Pane: return pane;
				case AttributeCode.DelayedMultiMask: return multiMask;
				// Border, Line and any other unlisted code return null.
				default: return null;
			}
		}

		public void SetAttribute(AttributeCode code, object value)
		{
			switch (code) {
				case AttributeCode.Text: text = (string)value; break;
				// Value-type cases unbox directly, so a null or a differently typed value throws,
				// unlike the Convert-based short cases below.
				case AttributeCode.Color: color = (Color)value; break;
				case AttributeCode.AlternateColor: alternateColor = (Color)value; break;
				case AttributeCode.Pattern: pattern = (HatchStyle)value; break;
				case AttributeCode.FillMode: fillMode = (FillMode)value; break;
				case AttributeCode.PointLabels_Visible: pointLabels.visible = (bool)value; break;
				case AttributeCode.PointLabels_Font: pointLabels.font = (Font)value; break;
				case AttributeCode.PointLabels_TextColor: pointLabels.textColor = (Color)value; break;
				case AttributeCode.Link: link = (Link)value; break;
				case AttributeCode.Stacked: stacked = (Stacked)value; break;
				case AttributeCode.Gallery: gallery = (Gallery)value; break;
				case AttributeCode.BarShape: barShape = (BarShape)value; break;
				case AttributeCode.MarkerShape: markerShape = (MarkerShape)value; break;
				// Convert.ToInt16 accepts any boxed numeric type, such as an int from a caller. A
				// value outside the short range throws OverflowException.
				case AttributeCode.MarkerSize: markerSize = Convert.ToInt16(value); break;
				case AttributeCode.MarkerStep: markerStep = Convert.ToInt16(value); break;
				case AttributeCode.Volume: volume = Convert.ToInt16(value); break;
				case AttributeCode.Visible: SetFlag(AttributesFlags.Visible, (bool)value); break;
				case AttributeCode.AxisX: axisX = (Axis)value; break;
				case AttributeCode.AxisY: axisY = (Axis)value; break;
				case AttributeCode.Pane: pane = (Pane)value; break;
				case AttributeCode.DelayedMultiMask: multiMask = (MultiFlag)value; break;
			}
		}

		/// <summary>The multi-series flag that setting an attribute on one series raises.</summary>
		public static MultiFlag AttributeCodeToMultiFlag(AttributeCode code)
		{
			switch (code) {
				case AttributeCode.Gallery: return MultiFlag.Gallery;
				case AttributeCode.Color: return MultiFlag.Color;
				default: return MultiFlag.Other;
			}
		}
	}
}

namespace DravoTec.WinForms
{
	/// <summary>A line or border: colour, width, style and effect.</summary>
	public class Line
	{
		/// <summary>
		/// An empty color means "use the ambient's colour for element", resolved on each read.
		/// </summary>
		IAmbient ambient;
		ElementColor element;
		Color color = Color.Empty;
		int width = 1;
		DashStyle style = DashStyle.Solid;
		BorderEffect effect;
		bool visible = true;

		public Line() : this(ElementColor.Base) { }
		public Line(ElementColor element) { this.element = element; }
		internal Line(IAmbient ambient, ElementColor element) { this.ambient = ambient; this.element = element; }

		internal IAmbient Ambient { get { return ambient; } }
		internal void SetAmbient(IAmbient ambient) { this.ambient = ambient; }
		internal SerializationFlags SerializationFlags { get; set; }

		public Color Color
		{
			// With an ambient, an empty colour reads as the ambient's element colour. Without one
			// it stays Color.Empty.
			get { return color.IsEmpty && ambient != null ? ambient.GetElementColor(element) : color; }
			// Each setter repaints through Repaint, which does nothing without an ambient.
			// UseForLines and BetweenSegments are plain auto-properties that do not repaint.
			set { color = value; Repaint(); }
		}

		public int Width { get { return width; } set { width = value; Repaint(); } }
		public DashStyle Style { get { return style; } set { style = value; Repaint(); } }
		public BorderEffect Effect { get { return effect; } set { effect = value; Repaint(); } }
		public bool Visible { get { return visible; } set { visible = value; Repaint(); } }
		public bool UseForLines { get; set; }
		public bool BetweenSegments { get; set; }

		/// <summary>A pen of this line's width and style in a colour.</summary>
		public Pen CreatePen(Color penColor)
		{
			// An empty penColor falls back to the Color property, so the ambient's element colour
			// is used when nothing is set. The caller owns the returned Pen and disposes it.
			Pen pen = new Pen(penColor.IsEmpty ? Color : penColor, width);
			pen.DashStyle = style;
			return pen;
		}

		internal void Repaint()
		{
			if (ambient != null)
				ambient.Repaint(RepaintFlags.Invalidate);
		}

		/// <summary>
		/// Assigns the fields directly, so loading triggers no repaint. Effect is not persisted.
		/// </summary>
		internal void Serialize(IPersistBase archive)
		{
			archive.Serialize("Color", ref color);
			archive.Serialize("Width", ref width, 1);
			style = (DashStyle)archive.Serialize("Style", style, DashStyle.Solid);
			archive.Serialize("Visible", ref visible, true);
		}
	}

	/// <summary>Whether and how a series shows the values of its points.</summary>
	public class PointLabels
	{
		/// <summary>
		/// Holds no values of its own. Every property reads and writes the owner's attribute table
		/// with fallback enabled.
		/// </summary>
		readonly PointAttributes owner;

		internal PointLabels(PointAttributes owner) { this.owner = owner; }

		public bool Visible
		{
			// When the owner has no value and no ambient, the null lookup becomes false.
			get { return (bool)(owner.GetAttribute(AttributeCode.PointLabels_Visible, true) ?? false); }
			set { owner.SetAttribute(AttributeCode.PointLabels_Visible, value); }
		}

		public Font Font
		{
			get { return owner.GetAttribute(AttributeCode.PointLabels_Font, true) as Font; }
			set { owner.SetAttribute(AttributeCode.PointLabels_Font, value); }
		}

		public Color TextColor
		{
			get { return (Color)(owner.GetAttribute(AttributeCode.PointLabels_TextColor, true) ?? Color.Empty); }
			set { owner.SetAttribute(AttributeCode.PointLabels_TextColor, value); }
		}
	}

	/// <summary>
	/// Attributes of a point (or of a series or of all series): each value set here overrides
	/// the chart-wide one; an unset value reads through to the chart's.
	/// </summary>
	public class PointAttributes : IPersistable
	{
		/// <summary>
		/// Holds only codes that were set. Presence of a key is what marks an override, even when
		/// its value equals the chart's.
		/// </summary>
		readonly Hashtable values = new Hashtable();
		IAmbient ambient;
		Line line, border;
		PointLabels pointLabels;

		public PointAttributes() { }

		internal IAmbient Ambient { get { return ambient; } set { ambient = value; } }

		internal int Series { get; set; }
		internal int Point { get; set; }

		/// <summary>This object's own value for a code, or (with fallback) the chart's.</summary>
		protected internal virtual object GetAttribute(AttributeCode code, bool fallback)
		{
			// ContainsKey is used instead of a null test, so a stored null, such as Text = null,
			// still counts as set and hides the chart's value.
			if (values.ContainsKey(code))
				return values[code];
			// With fallback false an unset code reads as null. The Text getter uses this, so a
			// series' text never inherits the chart's.
			if (fallback && ambient != null)
				return ambient.GlobalAttributes.GetAttribute(code);
			return null;
		}

		protected internal virtual bool SetAttribute(AttributeCode code, object value)
		{
			// Overwrites any earlier value for the code, always returns true and repaints with
			// UpdateSeries and Invalidate.
			values[code] = value;
			NotifyChanged(RepaintFlags.UpdateSeries | RepaintFlags.Invalidate);
			return true;
		}

		/// <summary>
		/// Removing does not call NotifyChanged, so any repaint after a removal has to be triggered
		/// separately.
		/// </summary>
		internal bool RemoveAttribute(AttributeCode code)
		{
			if (!values.ContainsKey(code))
				return false;
			values.Remove(code);
			return true;
		}

		internal bool HasAttribute(AttributeCode code) { return values.ContainsKey(code); }

		/// <summary>The value for a point of a series, through the chart's lookup order.</summary>
		internal object GetAttribute(AttributeCode code, int series, int point, object context)
		{
			// Lookup order is the point override, then the series, then the global values. For
			// example, for series 2, point 5 with no point entry but series 2 set to red, the
			// result is red. A negative point skips the point level, an out-of-range series skips
			// the series level, and a non-Chart ambient goes straight to the global values.
			Chart chart = ambient as Chart;
			if (chart != null && point >= 0 && chart.pointAttributes != null) {
				PointAttributes pa = chart.pointAttributes.GetAttributes(series, point);
				if (pa != null && pa.HasAttribute(code))
					return pa.values[code];
			}
			if (chart != null && series >= 0 && series < chart.Series.Count && chart.Series[series].HasAttribute(code))
				return chart.Series[series].values[code];
			return ambient == null ? null : ambient.GlobalAttributes.GetAttribute(code);
		}

		/// <summary>Copies the values this object sets onto chart-wide attributes.</summary>
		public bool Apply(AttributesBase target)
		{
			// Copies in hashtable order. The result is true whenever anything is set here, even
			// for codes the target's SetAttribute has no case for.
			foreach (DictionaryEntry e in values)
				target.SetAttribute((AttributeCode)e.Key, e.Value);
			return values.Count != 0;
		}

		internal void NotifyChanged(RepaintFlags flags)
		{
			if (ambient != null)
				ambient.Repaint(flags);
		}

		void IPersistable.Serialize(bool saving, IPersistBase pb) { SerializeAttributes(saving, pb); }

		/// <summary>Reads or writes the values this object sets, each under its code's name.</summary>
		internal void SerializeAttributes(bool save, IPersistBase pb)
		{
			foreach (AttributeCode code in Enum.GetValues(typeof(AttributeCode))) {
				string name = code.ToString();
				object v = values[code];
				// The type comes from the stored value or, for an unset code, from DefaultType.
				// Codes with no default type (links, axes, pane, Border, Line, DelayedMultiMask)
				// are handled only when a value is stored. A stored value of a type none of the
				// branches match is skipped.
				Type t = v != null ? v.GetType() : DefaultType(code);
				// Saving skips unset codes, so only this object's overrides are written.
				if (t == null || (save && v == null))
					continue;
				if (t == typeof(string)) {
					string text = (string)v;
					// On load, the value is stored only when the persister reports that it handled
					// the name, so an absent name leaves the code unset.
					if (pb.Serialize(name, ref text) && !save)
						values[code] = text;
				}
				else if (t == typeof(Color)) {
					Color c = v == null ? Color.Empty : (Color)v;
					if (pb.Serialize(name, ref c) && !save)
						values[code] = c;
				}
				else if (t == typeof(bool)) {
					bool b = v != null && (bool)v;
					// Passing !b as the default means the value never equals its default, so a set
					// bool is always written. On load, b starts as false.
					if (pb.Serialize(name, ref b, !b) && !save)
						values[code] = b;
				}
				else if (t.IsEnum) {
					// A value no member has stands for "not set", so every set value is written.
					Enum def = (Enum)Enum.ToObject(t, int.MinValue);
					// On load v is null, so the sentinel is both passed and compared. A result
					// equal to it means the name was absent, and the code stays unset.
					Enum e = pb.Serialize(name, (Enum)(v ?? def), def);
					if (!save && !e.Equals(def))
						values[code] = e;
				}
				else if (t == typeof(short) || t == typeof(int)) {
					// int.MinValue marks "not set". A loaded value is reboxed as short for short
					// codes. For example, Volume 60 is written as int 60 and read back as a boxed
					// short 60, the type the Convert.ToInt16 getters and
					// AttributesBase.SetAttribute handle.
					int i = v == null ? int.MinValue : Convert.ToInt32(v);
					if (pb.Serialize(name, ref i, int.MinValue) && !save && i != int.MinValue)
						values[code] = t == typeof(short) ? (object)(short)i : i;
				}
			}
		}

		/// <summary>
		/// Gives the type used to load a code that has no stored value yet. Null means the code is
		/// not loaded unless a value is already present.
		/// </summary>
		static Type DefaultType(AttributeCode code)
		{
			switch (code) {
				case AttributeCode.Text: return typeof(string);
				case AttributeCode.Color:
				case AttributeCode.AlternateColor:
				case AttributeCode.PointLabels_TextColor: return typeof(Color);
				case AttributeCode.Visible:
				case AttributeCode.PointLabels_Visible: return typeof(bool);
				case AttributeCode.Gallery: return typeof(Gallery);
				case AttributeCode.Stacked: return typeof(Stacked);
				case AttributeCode.MarkerShape: return typeof(MarkerShape);
				case AttributeCode.BarShape: return typeof(BarShape);
				case AttributeCode.FillMode: return typeof(FillMode);
				case AttributeCode.Pattern: return typeof(HatchStyle);
				case AttributeCode.MarkerSize:
				case AttributeCode.MarkerStep:
				case AttributeCode.Volume: return typeof(short);
				default: return null;
			}
		}

		public string Text
		{
			get { return GetAttribute(AttributeCode.Text, false) as string; }
			set { SetAttribute(AttributeCode.Text, value); }
		}

		public Color Color
		{
			// With no own value and no ambient, the null lookup becomes Color.Empty. The getters
			// below do the same with their listed defaults.
			get { return (Color)(GetAttribute(AttributeCode.Color, true) ?? Color.Empty); }
			set { SetAttribute(AttributeCode.Color, value); }
		}

		public Color AlternateColor
		{
			get { return (Color)(GetAttribute(AttributeCode.AlternateColor, true) ?? Color.Empty); }
			set { SetAttribute(AttributeCode.AlternateColor, value); }
		}

		public HatchStyle Pattern
		{
			get { return (HatchStyle)(GetAttribute(AttributeCode.Pattern, true) ?? HatchStyle.Horizontal); }
			set { SetAttribute(AttributeCode.Pattern, value); }
		}

		public FillMode FillMode
		{
			get { return (FillMode)(GetAttribute(AttributeCode.FillMode, true) ?? FillMode.Solid); }
			set { SetAttribute(AttributeCode.FillMode, value); }
		}

		public MarkerShape MarkerShape
		{
			get { return (MarkerShape)(GetAttribute(AttributeCode.MarkerShape, true) ?? MarkerShape.Marble); }
			set { SetAttribute(AttributeCode.MarkerShape, value); }
		}

		public short MarkerSize
		{
			// The fallback literal is boxed as short, and Convert.ToInt16 also accepts a stored
			// int, so either boxed type reads correctly.
			get { return Convert.ToInt16(GetAttribute(AttributeCode.MarkerSize, true) ?? (short)3); }
			set { SetAttribute(AttributeCode.MarkerSize, value); }
		}

		public short Volume
		{
			get { return Convert.ToInt16(GetAttribute(AttributeCode.Volume, true) ?? (short)75); }
			set { SetAttribute(AttributeCode.Volume, value); }
		}

		public BarShape BarShape
		{
			get { return (BarShape)(GetAttribute(AttributeCode.BarShape, true) ?? BarShape.Rectangle); }
			set { SetAttribute(AttributeCode.BarShape, value); }
		}

		public Gallery Gallery
		{
			get { return (Gallery)(GetAttribute(AttributeCode.Gallery, true) ?? Gallery.Lines); }
			set { SetAttribute(AttributeCode.Gallery, value); }
		}

		public Stacked Stacked
		{
			get { return (Stacked)(GetAttribute(AttributeCode.Stacked, true) ?? Stacked.No); }
			set { SetAttribute(AttributeCode.Stacked, value); }
		}

		public Line Line
		{
			get {
				// The Line captures the ambient on first access. A later Ambient assignment does
				// not reach a Line that already exists. Width 2 matches the chart-wide line width.
				if (line == null)
					line = new Line(ambient, ElementColor.Color) { Width = 2 };
				return line;
			}
		}

		public Line Border
		{
			get {
				// Uses the Border element colour and Line's default width of 1.
				if (border == null)
					border = new Line(ambient, ElementColor.Border);
				return border;
			}
		}

		public PointLabels PointLabels
		{
			get {
				if (pointLabels == null)
					pointLabels = new PointLabels(this);
				return pointLabels;
			}
		}
	}

	/// <summary>Attributes of one series: its text, visibility, gallery and axes on top of a point's.</summary>
	public class SeriesAttributes : PointAttributes, IRequiresAmbient, IRequiresIndex, IDisposable, ILegendBoxItem
	{
		int index;

		public SeriesAttributes() { }

		/// <summary>
		/// Series mirrors the index so that point lookups know which series this is.
		/// </summary>
		internal SeriesAttributes(IAmbient ambient, int index)
		{
			Ambient = ambient;
			this.index = index;
			Series = index;
		}

		void IRequiresAmbient.SetAmbient(IAmbient ambient) { Ambient = ambient; }
		/// <summary>
		/// Setting the index also resets OriginalPosition, which the constructor leaves at 0.
		/// </summary>
		void IRequiresIndex.SetIndex(int index) { this.index = index; Series = index; OriginalPosition = index; }

		internal int OriginalPosition { get; set; }
		internal int RequiredSeries { get { return 1; } }
		internal int GetReqSeries() { return RequiredSeries; }
		internal void PrepareAdd() { }

		public bool Visible
		{
			// Defaults to visible when there is no own value and no ambient.
			get { return (bool)(GetAttribute(AttributeCode.Visible, true) ?? true); }
			set { SetAttribute(AttributeCode.Visible, value); }
		}

		public AxisX AxisX
		{
			// Falls back to the chart's AxisX when neither this series nor the global values hold
			// an AxisX. The result is null when the ambient is not a Chart.
			get { return (GetAttribute(AttributeCode.AxisX, true) as AxisX) ?? (Ambient as Chart)?.AxisX; }
			set { SetAttribute(AttributeCode.AxisX, value); }
		}

		public AxisY AxisY
		{
			get { return (GetAttribute(AttributeCode.AxisY, true) as AxisY) ?? (Ambient as Chart)?.AxisY; }
			set { SetAttribute(AttributeCode.AxisY, value); }
		}

		public Pane Pane
		{
			get { return GetAttribute(AttributeCode.Pane, true) as Pane; }
			set { SetAttribute(AttributeCode.Pane, value); }
		}

		IGalleryType galleryType;
		IGalleryTypeEx galleryTypeEx;
		int galleryIndex;

		/// <summary>The gallery object that draws this series (the chart's when the series sets none).</summary>
		internal IGalleryType GalleryType
		{
			// A series with its own gallery type, or the global attributes themselves (even with
			// none), answer directly. Any other series needs a Chart ambient, or the cast throws,
			// and uses AllSeries.
			get {
				if (galleryType != null || this is GlobalAttributes)
					return galleryType;
				return ((Chart)Ambient).AllSeries.GalleryType;
			}
		}

		internal IGalleryTypeEx GalleryTypeEx
		{
			get {
				// This tests galleryType, not galleryTypeEx, so once SetGallery gives a series a
				// gallery type, its own Ex object and index are used together.
				if (galleryType != null || this is GlobalAttributes)
					return galleryTypeEx;
				return ((Chart)Ambient).AllSeries.GalleryTypeEx;
			}
		}

		internal int GalleryIndex
		{
			get {
				if (galleryType != null || this is GlobalAttributes)
					return galleryIndex;
				return ((Chart)Ambient).AllSeries.GalleryIndex;
			}
		}

		/// <summary>The gallery's properties (axes, markers, stacking) for this series.</summary>
		internal GalleryProp TypeProp
		{
			get {
				IGalleryType gt = GalleryType;
				// Without a gallery type the properties are just GalleryProp.Axis.
				return gt == null ? GalleryProp.Axis : gt.GetProperties(GalleryIndex);
			}
		}

		/// <summary>Sets the series' gallery (and its gallery objects).</summary>
		internal void SetGallery(Gallery gallery, int galleryIndex, IGalleryType galleryType, IGalleryTypeEx galleryTypeEx)
		{
			// The gallery objects are stored before SetAttribute, because SetAttribute repaints
			// and the repaint must see the new gallery.
			this.galleryIndex = galleryIndex;
			this.galleryType = galleryType;
			this.galleryTypeEx = galleryTypeEx;
			SetAttribute(AttributeCode.Gallery, gallery);
		}

		/// <summary>The series' index.</summary>
		internal int GetIndex() { return index; }

		/// <summary>
		/// Every series shares the chart's single organizer from AllSeries. The ambient must be a
		/// Chart.
		/// </summary>
		internal PointLabelOrganizer PointLabelOrganizer { get { return ((Chart)Ambient).AllSeries.PointLabelOrganizer; } }

		public void BringToFront() { }
		public void SendToBack() { }

		/// <summary>
		/// Following the WinForms ShouldSerialize convention, each property is persisted only when
		/// this series has its own value for the code.
		/// </summary>
		public virtual bool ShouldSerializeGallery() { return HasAttribute(AttributeCode.Gallery); }
		public virtual bool ShouldSerializeMarkerStep() { return HasAttribute(AttributeCode.MarkerStep); }
		public virtual bool ShouldSerializeBarShape() { return HasAttribute(AttributeCode.BarShape); }
		public virtual bool ShouldSerializeMarkerShape() { return HasAttribute(AttributeCode.MarkerShape); }
		public virtual bool ShouldSerializeMarkerSize() { return HasAttribute(AttributeCode.MarkerSize); }
		public virtual bool ShouldSerializePattern() { return HasAttribute(AttributeCode.Pattern); }
		public virtual bool ShouldSerializeFillMode() { return HasAttribute(AttributeCode.FillMode); }
		public virtual bool ShouldSerializeVolume() { return HasAttribute(AttributeCode.Volume); }
		public virtual bool ShouldSerializeAlternateColor() { return HasAttribute(AttributeCode.AlternateColor); }
		public virtual bool ShouldSerializeColor() { return HasAttribute(AttributeCode.Color); }

		/// <summary>
		/// Holds no unmanaged resources, so disposing does nothing.
		/// </summary>
		public void Dispose() { }
		void IDisposable.Dispose() { Dispose(); }
	}
}
