// Types of DravoTec.WinForms that the chart's files use and that are not in its shipped sources:
// enums, interfaces and small classes with the members the files call.
using System;
using System.Collections;
using System.Reflection;
using System.Resources;
using System.IO;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using System.Threading;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using DravoTec.WinForms.Internal.UI;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms
{
	/// <summary>
	/// Values run 0, 1, 2 and so on and are not bit flags, so a variable holds one kind of change
	/// at a time.
	/// </summary>
	public enum AllowChanges
	{
		Titles,
		SeriesGallery,
		AllowDrag,
		View3D,
		Rotate,
		LogarithmicScale,
		AxisStep,
		AxisScale
	}


	/// <summary>
	/// Each named change is its own bit, from 0x1 up to 0x1000, so several changes combine with |
	/// and are tested with &amp;. For example, Titles | Texts is 0x40 | 0x80 = 0xC0.
	/// </summary>
	[Flags]
	public enum AttributeChanges
	{
		a = 0,
		SeriesAttributes = 0x1,
		PointAttributes = 0x2,
		ConditionalAttributes = 0x4,
		Panes = 0x8,
		Axes = 0x10,
		CustomGridLines = 0x20,
		Titles = 0x40,
		Texts = 0x80,
		Tools = 0x100,
		BackgroundAndBorder = 0x200,
		Commands = 0x400,
		Extensions = 0x800,
		DataSourceSettings = 0x1000
	}


	public enum AxisPosition
	{
		Near,
		Far
	}

	public class AxisScaleBase
	{
		public AxisScaleBase(Axis a, IDataArray data, int index) { }
		public Axis ax;
		public void computeSpan() { }
		public double increment;
		public double computeMin(double min, double max) { return default(double); }
		public double packLabel(bool p0, double p1, ref double center) { return default(double); }
		public bool IsLabelPending() { return default(bool); }
		public double CorrectLabelValue(double vl) { return default(double); }
		protected virtual double AddDateStep(double vl) {  return default(double); }
		protected virtual double AddStep(double vl) {  return default(double); }
	}

	public class AxisSectionBase
	{
		public IAmbient Ambient { get; set; }
		internal ValueFormat GetValueFormat() { return default(ValueFormat); }
		public Size GetLabelExtent(IGraphicsEx graphics, Font font, bool p2) { return default(Size); }
		public void Repaint(RepaintFlags flags) { }
		public bool IsAutoStep { get; set; }
		public void Repaint() { }
		public void InvertLimits() { }
		public int RepaintDisable { get; set; }
		public void ApplyScrollPosition(object scaleInfo) { }
		public bool IsHorizontal(ScaleInfoBase scaleInfo) { return default(bool); }
		public bool IsAutoScrolling(ScaleInfoBase scaleInfo) { return default(bool); }
		public sbyte ToScaleValue(double baseValue) { return default(sbyte); }
		public bool IsOpposed(ScaleInfoBase scaleInfo) { return default(bool); }
		public Size GetLabelSize(IGraphicsEx gs, Font font, object value, double p3, ValueFormat format) { return default(Size); }
		/// <summary>
		/// A new section starts with its own AxisGrids instance rather than null, so callers can
		/// read Grids before assigning it.
		/// </summary>
		public AxisGrids Grids { get; set; } = new AxisGrids();
		public bool IsCategoryAxis() { return default(bool); }
		/// <summary>
		/// Sections start out visible.
		/// </summary>
		public bool Visible { get; set; } = true;
		public void OnCommandEvent(object csender, CommandsEventArgs e) { }
		public bool IsPointAxis(object bUseXData) { return default(bool); }
		public void GetDataRange(out double min, out double max, bool p2) { min = default(double); max = default(double); }
		public void SerializeSectionBase(IPersistBase psBase) { }
		public bool DefaultsToNear() { return default(bool); }
		public bool IsDataScale() { return default(bool); }
		public void ExitLegendItem() { }
		public void ExitScrollBar() { }
		public void SetAmbient(IAmbient pdOwner) { }
		public bool IsCategoryScale(bool bUseXData) { return default(bool); }
		public double GetLogValue(double min) { return default(double); }
		public void GetView(out double min, out double max, bool p2) { min = default(double); max = default(double); }
		public void UpdateExtendedAttributes(ScaleInfoBase si) { }
		public void UpdateMetrics(ScaleInfoBase si) { }
		public void SetPaneSize(int iPaneWidth, int iPaneHeight) { }
		public void CreateGrids(ScaleInfoBase si, IGraphicsEx graphEx, int width, bool p3) { }
		public void RefreshAxisLabelsParameters(ScaleInfoBase si, int width, bool p2) { }
		public void DeleteScrollBar() { }
		public void UpdateAxisLength(int width, bool p1) { }
		public ILabelCollection GetLabels() { return default(ILabelCollection); }
	}




	/// <summary>The Y axes of a pane.</summary>
	public class AxisYCollection : LabelAwareCollection
	{
		/// <summary>
		/// Only the internal constructor sets this; the public one leaves it null.
		/// </summary>
		readonly Pane pane;

		/// <summary>
		/// With a null ambient, the base collection's repaints do nothing, and added axes get no
		/// ambient until SetAmbient supplies one.
		/// </summary>
		public AxisYCollection() : base(null, true, RepaintFlags.Layout) { }
		/// <summary>
		/// Passing true for ownsItems means axes that are removed or cleared are disposed when they
		/// are IDisposable. Every Add, Insert, RemoveAt or Sort repaints the chart with Layout.
		/// </summary>
		internal AxisYCollection(IAmbient ambient, Pane pane) : base(ambient, true, RepaintFlags.Layout) { this.pane = pane; }

		/// <summary>
		/// The cast throws InvalidCastException if an item that is not an AxisY was stored through
		/// the base IList members.
		/// </summary>
		public new AxisY this[int index] { get { return (AxisY)base[index]; } }
		/// <summary>
		/// Goes through the base Add, which prepares the axis with the ambient, its index and this
		/// collection, then repaints. It returns the position where the axis was stored.
		/// </summary>
		public int Add(AxisY axis) { return base.Add(axis); }
		internal void GetScaleInfo(ScaleInfoBase scaleInfo, IGraphicsEx gx, RepaintFlags repaintFlags, ref Rectangle rcChart) { }
		internal AxisPaint DrawPart1(MarkHitDetector painter, Rectangle[] rects, AxisPaint flagsToPaint) { return AxisPaint.None; }
		internal void DrawPart2(MarkHitDetector painter) { }
		internal IUIObject Locate(MarkHitDetector painter, Rectangle[] rects, int x, int y, bool scrollBars) { return null; }
	}

	public enum BorderEffect
	{
		Opposite,
		None,
		Dark
	}

	/// <summary>
	/// Each flag is a distinct bit, so several internal states can be set at once and cleared one
	/// by one with &amp; ~flag.
	/// </summary>
	[Flags]
	public enum ChartInternalFlags
	{
		IgnoreInvalidate = 0x1,
		PersonalizationRestored = 0x2,
		Disposing = 0x4,
		IgnoreBackground = 0x8
	}

	/// <summary>
	/// Distinct bits. For example, ScrollBars | ToolTips is 0x2 | 0x8 = 0xA.
	/// </summary>
	[Flags]
	public enum ChartStyles
	{
		Monochrome = 0x1,
		ScrollBars = 0x2,
		AllowScroll = 0x4,
		ToolTips = 0x8,
		OnlyChart = 0x10,
		NoTextSmoothing = 0x20
	}





	/// <summary>
	/// Sequential values from 0: Top is 0, None is 1 and External is 2. A default DockBorder is
	/// therefore Top, not None.
	/// </summary>
	public enum DockBorder
	{
		Top,
		None,
		External
	}

	/// <summary>
	/// Sequential values from 0, so a default FileFormat is BinaryTemplate.
	/// </summary>
	public enum FileFormat
	{
		BinaryTemplate,
		Text,
		Metafile,
		Bitmap,
		Xml
	}




	/// <summary>
	/// Sequential values from 0, so a default HighlightState is Never.
	/// </summary>
	public enum HighlightState
	{
		Never,
		Dimmed,
		Always,
		Normal,
		Highlighted
	}


	/// <summary>The kinds of objects a hit test finds.</summary>
	public enum HitType
	{
		/// <summary>
		/// None is pinned to 0 so that a default HitType, or a hit that found nothing, reads as
		/// None.
		/// </summary>
		None = 0,
		Plot,
		Pane,
		Points,
		/// <summary>
		/// Point takes the value of Points, so the two names compare equal and a switch cannot have
		/// a case for each.
		/// </summary>
		Point = Points,
		Series,
		SomeObject,
		PointValue,
		AxisScrollbar,
		Axis,
		Title,
		LegendBox,
		CustomGridLine,
		Between,
		ToolBar,
		DataTable
	}

	public interface IAxisScale
	{
	}




	public interface ILegendItemCollection
	{
		bool ShowInLegend { get; }
		int CountVisible();
		bool HasKeyLegends { get; }
		bool DrawLine(PaintMarkBase paintMark);
		void BeforeLoop(PaintMarkBase paintMark, bool reverse, bool visibleOnly, ref bool skip);
		void AfterLoop(PaintMarkBase paintMark);
		bool NextItem(PaintMarkBase paintMark, bool reverse, out string key, out string text, out ILegendBoxItem item, out int index);
		Size GetTextExtent(IGraphicsEx graphics, Font font, out bool fixedWidth, out Size keySize);
		bool GetHighlightArgs(Chart chart, int index, HighlightEventArgs args);
		ILabelCollection Labels { get; }
	}

	public interface IScrollBarContainer
	{
		void UpdateScrollPosition(EmbeddedScrollBar scrollBar);
	}

	public interface IUIObjPaint
	{
		void GetPaintLocation(out object paintWindow, out Rectangle area);
	}











	/// <summary>
	/// Sequential values from 0, so a default AxesStyle is None.
	/// </summary>
	public enum AxesStyle
	{
		None,
		Frame3D,
		Math,
		FlatFrame
	}

	/// <summary>
	/// Sequential values, not flags, so one value names a single kind of content.
	/// </summary>
	public enum FileContents
	{
		ColorsAndStyles,
		Titles,
		General,
		Text,
		TitlesText,
		Fonts,
		SeriesAttributes,
		PerPointAttributes,
		Scale,
		ScrollZoomInfo,
		AxisSections
	}











	public class ToolTipWindow
	{
		public void ShowText(string text) { }
		public void Hide() { }
	}

	public class HighlightStateInfo
	{
		public bool objectHighlighted;
	}

	public class View3D
	{
	}


	public class UserZoomingEventArgs : EventArgs
	{
		public UserZoomingEventArgs(int x, int y, int x1, int y1) { }
		public bool Handled { get; set; }
	}



	/// <summary>How a series' area is filled.</summary>
	public enum FillMode
	{
		Solid,
		Pattern,
		Gradient,
		Monochrome
	}
}

// Namespaces the files import; their types live in DravoTec.WinForms and DravoTec.WinForms.Internal.
namespace DravoTec.WinForms.Collections { }
namespace DravoTec.WinForms.Util { }
namespace DravoTec.WinForms.Visitors { }

namespace DravoTec.WinForms.DataProviders
{
	/// <summary>What parsing a text field found: a number, text, or the end of the line.</summary>
	[Flags]
	internal enum ParseFlags
	{
		/// <summary>
		/// None is 0; the other values are separate bits that a parse result can combine.
		/// </summary>
		None = 0,
		Numeric = 0x1,
		Text = 0x2,
		/// <summary>
		/// EndOfLine combines with what was found. For example, Numeric | EndOfLine is 0x1 | 0x8 =
		/// 0x9, a number that was the last field on its line.
		/// </summary>
		EndOfLine = 0x8
	}
}

namespace DravoTec.WinForms.Galleries
{



}
