// Types of DravoTec.WinForms.Internal that the chart's files use and that are not in its shipped
// sources: enums, interfaces and the base classes of its parts, with the members the files call.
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

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// Holds one adornment's layout and painting settings as public fields. Its Dispose is a plain
	/// virtual method: the class does not implement IDisposable, so a using statement cannot take
	/// an AdornmentBase, and Dispose must be called on it directly.
	/// </summary>
	internal abstract class AdornmentBase
	{
		public Rectangle _padding { get; set; }
		/// <summary>
		/// paintFlags, flags and painterFlags are three separate PainterFlags fields. Writing one
		/// leaves the other two unchanged, so code that sets a flag must read it back from the same
		/// field.
		/// </summary>
		internal PainterFlags paintFlags;
		public ElementColor _element { get; set; }
		public Rectangle _frame;
		public void InitPainter(IResourceSource resources, string uniqueId, string imgName) { }
		public Color _lookColor { get; set; }
		internal static Rectangle GetRect(IResourceSource pe) { return default(Rectangle); }
		public BorderPainterBase CloneBorder() { return default(BorderPainterBase); }
		public static void ReadText(IResourceSource source, string fileName, out string text) { text = default(string); }
		public Rectangle tileOffset;
		public PainterFlags flags;
		public ElementAdornment[] elements;
		public Rectangle clientMargin;
		public Rectangle vertBar;
		public ElementColor background;
		public BorderSegment[] gradientSegments;
		public ElementColor gradientColor;
		public LinearGradientMode gradientMode;
		public Rectangle externalMargin;
		public int maskWidth;
		public int maskHeight;
		public Rectangle panelInset;
		public Rectangle panelSpacing;
		public Rectangle horzBar;
		public BorderSegment[] innerSegments;
		public Rectangle contentMargin;
		protected virtual void LoadImages(IResourceSource resources) {  }
		public virtual void Dispose() {  }
		public virtual BorderPainterBase GetPainter() {  return default(BorderPainterBase); }
		public PainterFlags painterFlags;
		public SimpleBorderType simpleBorder;
	}

	public enum AdornmentElement
	{
		Background
	}

	/// <summary>
	/// Not marked [Flags] and numbered from zero in order, so None is 2 and members do not combine:
	/// Painted | None gives 3, which is Border.
	/// </summary>
	public enum AdornmentFlags
	{
		FlagEndDraw,
		Painted,
		None,
		Border,
		Flat,
		Drawn,
		Paint,
		System,
		Advanced,
		Mask,
		Internal
	}

	/// <summary>
	/// A struct, so assignment copies every field. IAdornment.Draw takes it by ref, which lets the
	/// adornment's changes reach the caller's copy.
	/// </summary>
	public struct AdornmentInfo
	{
		public Color clrBack;
		public bool bNoBack;
		public Color clrExternal;
		public DockArea nParam;
		public IAdornmentHost host;
		public Point ptOffset;
		public IAdornment adornmentOutside;
		public DockBorder dockBorder;
		public IAdornment adornmentBack;
		public Rectangle rBack;
		public bool bNoAdornment;
	}

	/// <summary>
	/// Implicitly numbered, so None is 0 and is the value of an unset field.
	/// </summary>
	public enum AdornmentItem
	{
		None,
		Pane,
		Outside,
		Inside,
		External,
		Background,
		DockArea,
		Foreground
	}





	/// <summary>
	/// Bit flags that AxisPaintInfo carries in axisPaintRet. None is zero, so test it with ==, and
	/// test each stage with a mask such as (value &amp; AxisPaint.Grid) != 0.
	/// </summary>
	[Flags]
	public enum AxisPaint
	{
		None = 0,
		Before = 0x1,
		Grid = 0x2,
		Labels = 0x4,
		Detected = 0x8,
		After = 0x10,
		Title = 0x20
	}

	/// <summary>
	/// A class, so one instance passed between calls is shared, and a change to any of its fields
	/// is seen by every holder.
	/// </summary>
	public class AxisPaintInfo
	{
		public int xyAxis;
		public bool bEmbeddedScroll;
		public bool bHorz;
		public int nWall;
		public bool scrollBarVisible;
		public AxisPaint axisPaintRet;
		public bool bFirstInGroup;
		public bool bAxis2;
		public HighlightState highlightGridState;
		public bool clipped;
		public bool useTwoLevels;
		public Size szLabel;
		public Rectangle rcLabel;
		public StringAlignment alignment;
		public StringAlignment lineAlignment;
		public bool hasLabels;
		public bool back;
		public AxisSection axisSection;
		public int xAct;
		public int yAct;
	}



	/// <summary>
	/// Sequential values, not bit flags. Each names one event and is passed to
	/// DockableBar.OnBarEvent together with an untyped param.
	/// </summary>
	public enum BarEvent
	{
		VisibleChanged,
		Init,
		SetDoubleBuffer,
		ShowContextMenu,
		ParentVisible,
		ChangeColors,
		Repaint,
		BestSize,
		SizeChanged,
		ChangeDock,
		ChangeClient,
		PrepareGraphics
	}


	/// <summary>
	/// Backed by long because the top members do not fit in int: FirstStock is 0x80000000 and
	/// Secondary is 0x100000000 (2 to the 32nd). A cell mask must therefore be kept in a long, or
	/// those bits are lost.
	/// </summary>
	[Flags]
	public enum BorderCell : long
	{
		BottomRow = 0x1,
		Left = 0x2,
		RightSide = 0x4,
		TopLeft = 0x8,
		Top = 0x10,
		TopRight = 0x20,
		BottomLeft = 0x40,
		Bottom = 0x80,
		BottomRight = 0x100,
		Right = 0x200,
		VertBarTop = 0x400,
		VertBarBottom = 0x800,
		VertBar = 0x1000,
		HorzBarLeft = 0x2000,
		HorzBarRight = 0x4000,
		HorzBar = 0x8000,
		InnerTop = 0x10000,
		InnerLeft = 0x20000,
		InnerRight = 0x40000,
		InnerBottom = 0x80000,
		InnerTopLeft = 0x100000,
		InnerTopRight = 0x200000,
		InnerBottomLeft = 0x400000,
		InnerBottomRight = 0x800000,
		ExternalTopLeft = 0x1000000,
		ExternalTopRight = 0x2000000,
		ExternalBottomLeft = 0x4000000,
		ExternalBottomRight = 0x8000000,
		Middle = 0x10000000,
		MiddleLeft = 0x20000000,
		MiddleRight = 0x40000000,
		FirstStock = 0x80000000,
		Secondary = 0x100000000,
		TileHorizontal = 0x200000000,
		TileVertical = 0x400000000
	}

	/// <summary>
	/// All is -1, with every bit set, so (x &amp; All) == x for each value x, and All also covers
	/// any bit not named here.
	/// </summary>
	[Flags]
	public enum BorderCoreFlag
	{
		All = -1,
		Right = 0x1,
		Bottom = 0x2,
		Swap = 0x4,
		Left = 0x8,
		Adjust = 0x10,
		Top = 0x20
	}

	/// <summary>
	/// Each member is one bit, so types combine with |, e.g. RaisedInner | SunkenOuter is 0x6.
	/// </summary>
	[Flags]
	public enum BorderCoreType
	{
		WindowFrame = 0x1,
		RaisedInner = 0x2,
		SunkenOuter = 0x4,
		SunkenInner = 0x8,
		RaisedOuter = 0x10,
		Flat = 0x20,
		Outer = 0x40,
		Inner = 0x80,
		DarkOuter = 0x100,
		LightOuter = 0x200
	}

	public class BorderDescriptor
	{
		public ImageBorderType type;
		internal AdornmentBase adornment;
		internal void Initialize(AdornmentBase adornment) { }
		public Mutex mutex;
	}

	public class BorderLayout
	{
		public int top;
		public int topHeight;
		public BorderFlags flags;
		public int leftWidth;
		public int rightWidth;
		public BorderCell topLeft;
		public BorderCell topCenter;
		public BorderCell topRight;
		public BorderCell bottomLeft;
		public BorderCell left;
		public BorderCell bottomRight;
		public BorderCell right;
		public int inner;
		public BorderCell bottomCenter;
		public int bottomHeight;
		public Color start;
		public Color finish;
	}

	/// <summary>
	/// Flags is typed SegmentFlags, which is sequential rather than bit flags. AnchorLeft is 0 and
	/// the default, and StretchHorizontal | AnchorTop gives 3, the value of StretchVertical.
	/// </summary>
	public class BorderSegment
	{
		public SegmentFlags Flags { get; set; }
		public int Width { get; set; }
		public int X { get; set; }
		public int Height { get; set; }
		public int Y { get; set; }
	}

	public enum CheckSprite
	{
		Arrow,
		Check
	}

	public class ColorBlender
	{
		public ColorBlender(Color current, Color alt, int intervals) { }
		public void StartBlending() { }
		public Color NextColor() { return default(Color); }
	}


	public delegate void CommandEventHandler(object sender, CommandsEventArgs e);

	/// <summary>
	/// ExternalHandler and TopMenu are separate bits, and None is zero, so both together give 0x3.
	/// </summary>
	[Flags]
	public enum CommandMenuFlags
	{
		ExternalHandler = 0x1,
		None = 0,
		TopMenu = 0x2
	}

	[Flags]
	public enum CommandPaintFlags
	{
		List = 0x1,
		NoSelector = 0x2,
		MenuBar = 0x4,
		Text = 0x8,
		NoImage = 0x10,
		ComboEdit = 0x20,
		NoListSel = 0x40,
		MenuFixes = 0x80,
		NoCheck = 0x100,
		Combo = 0x200,
		IndentText = 0x400,
		Toolbar = 0x800,
		Horz = 0x1000,
		ForceDisabled = 0x2000,
		ForceOwnerDraw = 0x4000
	}

	[Flags]
	public enum CommandPaintStyle
	{
		Fade = 0x1
	}

	/// <summary>
	/// Each state is one bit, so a command can be Checked and Disabled at once (0x4 | 0x8 = 0xC).
	/// </summary>
	[Flags]
	
	public enum CommandStates
	{
		Dirty = 0x1,
		Child = 0x2,
		Checked = 0x4,
		Disabled = 0x8,
		Selector = 0x10,
		Default = 0x20,
		CustomList = 0x40
	}

	/// <summary>
	/// None is zero, listed among the single bits. Styles combine with |, e.g. TwoState | Group is
	/// 0xC.
	/// </summary>
	[Flags]
	public enum CommandStyles
	{
		Selector = 0x1,
		VirtualList = 0x2,
		TwoState = 0x4,
		Group = 0x8,
		GroupHead = 0x10,
		ChildImage = 0x20,
		OwnerDraw = 0x40,
		None = 0,
		PreferImage = 0x80,
		Transposed = 0x100,
		SmartList = 0x200,
		ShowTextOnly = 0x400,
		TextOnly = 0x800
	}

	public class CommandsEventArgs
	{
		public CommandsEventArgs(int id, int parentId) { }
		public IUIObject uiObject;
		public CommandsEventArgs(object chart, int id, int parentId, int markerValueIndex, int seriesIndex) { }
		public int nID;
		public bool bContinue;
		public int nID2;
		public CommandEventNotify nNotify;
		public Control control;
		public int nPos;
		public int nPos2;
		public Size size;
	}

	/// <summary>
	/// Bit flags with no zero member, so a default value, or an out value left at zero, means
	/// neither Center nor Spread.
	/// </summary>
	[Flags]
	public enum ContentLayout
	{
		Center = 0x1,
		Spread = 0x2
	}

	internal class ControlFactory
	{
		public static ComboBox CreateComboBox(object rtTable, string name) { return default(ComboBox); }
		public static CommandComboBox CreateCommandCombo(object rtTable, string name, CommandCollection commands, int p3, int p4, int p5) { return default(CommandComboBox); }
		public static Label CreateLabel(object rtTable, string name) { return default(Label); }
		public static CheckBox CreateCheckBox(object rtTable, string name) { return default(CheckBox); }
		public static CommandDropDown CreateColorPicker(object rtTable, string name, CommandCollection commands, int p3, int colorArgb) { return default(CommandDropDown); }
		public static ComboBox CreatePaletteCombo(object rtTable, string name) { return default(ComboBox); }
		public static NumericUpDown CreateNumericUpDown(object rtTable, string name) { return default(NumericUpDown); }
		public static PictureBox CreatePictureBox(object rtTable, string name) { return default(PictureBox); }
		public static GroupBox CreateGroupBox(object rtTable, string name, Control[] controls) { return default(GroupBox); }
		public static void ApplyResources(object rtTable, DevStudioPromptDialog dialog) { }
		public static RadioButton CreateRadioButton(object rtTable, string name) { return default(RadioButton); }
		public static Button CreateButton(object rtTable, string name) { return default(Button); }
		/// <summary>
		/// A plain stand-in for the vendor's properties dialog, which is not shipped: grids on the
		/// parts a chart's custom format keeps (its series, axes and legend), opened on the part
		/// asked for. The chart draws each change and reports them as the user's on OK.
		/// </summary>
		public static bool ShowPropertiesDialog(object chartHost, Chart chart, IUIObject context, int pageNumber, object resources)
		{
			// parts and names are parallel arrays: the tab built at index i shows parts[i] under
			// names[i]. An entry added to one must be added to the other at the same index.
			object[] parts = { chart.AllSeries, chart.AxisX, chart.AxisY, chart.LegendBox };
			string[] names = { "Series", "X Axis", "Y Axis", "Legend" };
			// The using block disposes the form, and with it the tab pages, grids and button added
			// to its controls.
			using (Form form = new Form { Text = "Chart Properties", Size = new Size(420, 520), StartPosition = FormStartPosition.CenterParent }) {
				TabControl tabs = new TabControl { Dock = DockStyle.Fill };
				for (int i = 0; i < parts.Length; i++) {
					// Each PropertyGrid edits the chart's live object directly, so a change takes
					// effect at once, and closing the dialog does not undo it.
					PropertyGrid grid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = parts[i] };
					// Invalidate(true) also invalidates child controls, so the chart repaints
					// after every property edit while the dialog is still open.
					grid.PropertyValueChanged += delegate { chart.Invalidate(true); };
					tabs.TabPages.Add(new TabPage(names[i]));
					tabs.TabPages[i].Controls.Add(grid);
				}
				// Array.IndexOf compares context with each part through Equals. A context that
				// matches none gives -1, which Math.Max turns into 0, so the Series tab opens;
				// passing chart.AxisY selects index 2.
				tabs.SelectedIndex = Math.Max(0, Array.IndexOf(parts, context));
				Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
				// One button serves as both accept and cancel, so Enter and Esc each close the
				// form with DialogResult.OK.
				form.AcceptButton = form.CancelButton = ok;
				// tabs is added before ok. Docking is laid out from the last-added control back,
				// so the button takes its strip along the bottom first and the Fill tab control
				// gets the rest.
				form.Controls.Add(tabs);
				form.Controls.Add(ok);
				// ShowDialog(chart) makes the chart the owner, which CenterParent uses to place
				// the form, and it blocks until the form closes.
				form.ShowDialog(chart);
			}
			// Raised after the dialog closes, whatever the user did, and the method then returns
			// true in every case.
			chart.OnChangedByUser(new ChangedByUserEventArgs(chart));
			return true;
		}
	}

	/// <summary>
	/// None is zero, and the other styles are single bits, so HideLine | HideText is 0x18.
	/// </summary>
	[Flags]
	public enum CustomGridLineStyles
	{
		None = 0,
		ShowValue = 0x1,
		Hide = 0x2,
		BackOnly = 0x4,
		HideLine = 0x8,
		HideText = 0x10,
		ColorText = 0x20,
		OutsideText = 0x40
	}


	public delegate void DataChangedEventHandler(object sender, DataChangedEventArgs e);

	public enum DataElement
	{
		YValue,
		XValue,
		IniValue
	}

	/// <summary>
	/// None is zero among the bits; a provider's flags combine with |, e.g. ColumnNames |
	/// ChangedEvent is 0x14.
	/// </summary>
	[Flags]
	public enum DataProviderFlags
	{
		IsSeriesGenerated = 0x1,
		HasItemProperties = 0x2,
		None = 0,
		ColumnNames = 0x4,
		DelayReadToBind = 0x8,
		ChangedEvent = 0x10
	}

	public abstract class DockableBar : IDisposable, IRequiresFrameAmbient
	{
		/// <summary>
		/// The constructor reads three virtual default properties, so a derived override runs
		/// before the derived constructor body. An override that returns a field set in that
		/// constructor sees the field still at its default.
		/// </summary>
		protected DockableBar(ElementColor color)
		{
			Visible = DefaultVisible;
			Dock = DefaultDock;
			Border = DefaultDockBorder;
		}
		public BarFlags Flags { get; set; }
		public DockBorder Border { get; set; }
		public int ZOrder { get; set; }
		public bool AutoSize { get; set; }
		public bool Visible { get; set; }
		public void Serialize(bool bSave, IPersistBase persist) { }
		public bool IsHorizontal { get; set; }
		public IAmbient Ambient { get; set; }
		public void ResetMouseEventArgs() { }
		public void Repaint() { }
		public void DrawBar(IGraphicsEx gx, Rectangle clipRect) { }
		public Color BackColor { get; set; }
		public Rectangle PaintRectangle { get; set; }
		public DockArea Dock { get; set; }
		public string GetId() { return default(string); }
		public Rectangle DisplayRectangle { get; set; }
		public IGraphicsEx CreateGraphics() { return default(IGraphicsEx); }
		public void Repaint(Rectangle rect) { }
		public int ExternalGap { get; set; }
		internal bool PlotAreaOnly { get; set; }
		public void RecalcFrameLayout(bool p0) { }
		public TitleCollection Titles { get; set; }
		protected virtual void Dispose(bool disposing) {  }
		protected virtual int OnBarEvent(BarEvent barEvent, object param) {  return default(int); }
		protected virtual bool PaintClient(PaintBar paint, ref PaintInfo paintInfo) {  return default(bool); }
		protected virtual Size GetCompactDisplaySizeAndLayout(IGraphicsEx gx, Rectangle r, out ContentLayout layout) { layout = default(ContentLayout); return default(Size); }
		protected virtual DockBorder DefaultDockBorder { get { return default(DockBorder); } }
		protected virtual DockArea DefaultDock { get { return default(DockArea); } }
		protected virtual bool DefaultVisible { get { return default(bool); } }
		/// <summary>
		/// The public Dispose calls Dispose(true) and then suppresses finalization; derived bars
		/// release what they own by overriding Dispose(bool).
		/// </summary>
		public void Dispose() { Dispose(true); GC.SuppressFinalize(this); }
		public bool Compact { get; set; }
		public Chart Control { get; set; }
		public int IgnoreLayout { get; set; }
		/// <summary>
		/// An explicit interface member, reachable only through an IRequiresFrameAmbient reference.
		/// It stores the ambient in the internal FrameAmbient property.
		/// </summary>
		void IRequiresFrameAmbient.SetAmbient(IFrameAmbient ambient) { FrameAmbient = ambient; }
		internal IFrameAmbient FrameAmbient { get; set; }
		public int Width { get; set; }
		public int Height { get; set; }
	}

	public class DockableFrame
	{
		public IAdornment Background { get; set; }
		public Control.ControlCollection Controls { get; set; }
		public Control Container { get; set; }
		public void RecalcLayout(object p0, LayoutFlag flags) { }
		public Point Origin { get; set; }
		public IAdornment Border { get; set; }
		public int IgnoreLayout { get; set; }
		public void EndPaint(object p0, LayoutFlag lfImageOldDirty) { }
		/// <summary>
		/// The paint signatures chain: BeginPaint hands out two LayoutFlag values, the first of
		/// which DoPaint takes and the second EndPaint.
		/// </summary>
		public void BeginPaint(IGraphicsEx gr, ref Rectangle rc, PaintBar pb, out LayoutFlag lfIgnorePlotChanged, out LayoutFlag lfImageOldDirty) { lfIgnorePlotChanged = default(LayoutFlag); lfImageOldDirty = default(LayoutFlag); }
		public void DoPaint(IGraphicsEx gr, ref Rectangle rc, PaintBar pb, LayoutFlag lfIgnorePlotChanged) { }
		public bool HasSize { get; set; }
		public void Paint(IGraphicsEx gx, ref Rectangle rect, PaintBar pb) { }
		public DockableFrame(Chart chart) { }
	}

	public delegate void DrawItemCmdEventHandler(object sender, DrawItemCmdEventArgs e);

	[Flags]
	public enum DrawItemCmdState
	{
		Default = 0x1,
		Selected = 0x2,
		Toolbar = 0x4,
		ComboBoxEdit = 0x8,
		Disabled = 0x10
	}

	public class DrawText
	{
		public static string RichTextToPlainText(string text) { return default(string); }
		public DrawText(Color textColor, StringAlignment textAlign, StringAlignment lineAlign, DrawTextStyles textStyle) { }
		public DrawText(Color textColor, StringAlignment textAlign, StringAlignment lineAlign) { }
		public void DrawString(IGraphicsEx gx, Font itemFont, string text, ref Rectangle r, Color color) { }
		public void Dispose() { }
		public DrawText(Color color, StringAlignment alignment, StringAlignment lineAlignment, DrawTextStyles styles, int rotation, bool p5) { }
		public void DrawString(IGraphicsEx gx, Font font, string text, ref Rectangle rc) { }
		public DrawText(Color labelColor, object alignment, object lineAlignment, object drawTextStyle, int drawTextParam) { }
		public StringTrimming Trimming { get; set; }
		public Color Color { get; set; }
	}

	/// <summary>
	/// Single bits that combine with |, e.g. SingleLine | NoClip is 0x5; None is zero.
	/// </summary>
	[Flags]
	public enum DrawTextStyles
	{
		None = 0,
		SingleLine = 0x1,
		WordBreak = 0x2,
		NoClip = 0x4,
		RichText = 0x8,
		NoClipping = 0x10,
		RightAlignBug = 0x20
	}

	/// <summary>
	/// Passes key straight to DescriptionAttribute, so Description returns the key text itself; the
	/// constructor does no lookup of its own.
	/// </summary>
	[AttributeUsage(AttributeTargets.All)]
	public sealed class SfxDescriptionAttribute : DescriptionAttribute
	{
		public SfxDescriptionAttribute(string key) : base(key) { }
	}

	/// <summary>
	/// Implicitly numbered from zero in order, so Pane is 0 and the default, and any value kept as
	/// a number depends on this order.
	/// </summary>
	public enum ElementColor
	{
		Pane,
		FrameIn,
		Base,
		LegendBox,
		PlotArea,
		Background,
		Axis,
		Title,
		TitleBack,
		Color,
		CustomGridLine,
		CustomGridLineText,
		RealTimeLoopMarker,
		Button,
		BackColor,
		Border
	}

	/// <summary>
	/// All is -1 (every bit) and None is 0. The rest are single bits, so Front | Top is 0x24.
	/// </summary>
	[Flags]
	public enum Face
	{
		All = -1,
		RightBorder = 0x1,
		LeftBorder = 0x2,
		None = 0,
		Top = 0x4,
		Bottom = 0x8,
		NoSideBorders = 0x10,
		Front = 0x20,
		Back = 0x40,
		Left = 0x80,
		Right = 0x100,
		StackedAbove = 0x200,
		StackedBelow = 0x400
	}


	[Flags]
	public enum FieldUsage
	{
		Label = 0x1,
		FromValue = 0x2,
		Value = 0x4,
		XValue = 0x8,
		ColumnHeading = 0x10,
		RowHeading = 0x20,
		KeyLabel = 0x40,
		Default = 0x80
	}

	public enum GalleryAttribute
	{
		InfoString,
		NumSeriesPaint,
		Highlight,
		DesignObject,
		GalleryBitmap,
		GalleryStrings,
		NumTypes,
		DesignString,
		DynamicSeries
	}

	/// <summary>
	/// Backed by long; a gallery's properties combine with |, e.g. Stacked | Percentage is 0x6000.
	/// </summary>
	[Flags]
	public enum GalleryProp : long
	{
		Connected = 0x1,
		Centered = 0x2,
		CustomLegend = 0x4,
		OneSeries = 0x8,
		NeedPen = 0x10,
		Marker = 0x20,
		Axis = 0x40,
		NoMulti = 0x80,
		Polar = 0x100,
		NoAxes = 0x200,
		XY = 0x400,
		Stackable = 0x800,
		AlwaysHorz = 0x1000,
		None = 0,
		Stacked = 0x2000,
		Percentage = 0x4000,
		AcumSeries = 0x8000,
		NoDetect = 0x10000,
		UseIniValues = 0x20000,
		InfoString = 0x40000,
		MustCluster = 0x80000,
		NoCluster = 0x100000,
		No3D = 0x200000,
		No3DView = 0x400000,
		Cylinder = 0x800000,
		NoClip = 0x1000000,
		Horz = 0x2000000,
		SideBySide = 0x4000000,
		ConnectedZAxis = 0x8000000,
		ClipStraight = 0x10000000,
		AcumScale = 0x20000000,
		NoCrossTab = 0x40000000
	}

	public enum GetInfoStringFlag
	{
		Title
	}


	public delegate void GetTipEventHandler(object sender, GetTipEventArgs e);

	/// <summary>
	/// Implicitly numbered, so GreaterThan, not None, is 0 and the value of an unset field; None is
	/// 1.
	/// </summary>
	public enum HighlightCondition
	{
		GreaterThan,
		None,
		Values,
		Default,
		LessThan
	}

	public class HighlightLegendAttributes
	{
		public HighlightLegendAttributes(LegendBox legendBox) { }
		public LegendBox Target { get; set; }
		public Chart Control { get; set; }
		public void OnVisibleChanged(bool visible) { }
		public void OnMouseMoveEvent(MouseEventArgs arguments, LegendBox legendBox) { }
		public void OnMouseClick(MouseEventArgs arguments, LegendBox legendBox) { }
		public void OnMouseLeave(LegendBox legendBox) { }
		public void OnMouseEnter(LegendBox legendBox) { }
		public void OnMouseHover(LegendBox legendBox) { }
		public void SourceMode(HighlightModes mode) { }
	}

	public class HighlightingEventArgs
	{
		public HighlightingEventArgs(object attributes) {  }
		public IHighlightResolver Resolver { get; set; }
		public HighlightingEventArgs(MouseEventArgs mouseArgs, object p1) { }
	}

	public delegate void HighlightingEventHandler(object sender, HighlightingEventArgs e);

	/// <summary>
	/// On and Off are separate bits, so a value may carry both, or neither when it is None (0).
	/// </summary>
	[Flags]
	public enum HiliteFlags
	{
		On = 0x1,
		Off = 0x2,
		None = 0,
		Pushed = 0x4
	}

	public delegate void HitTestEventHandler(object sender, HitTestEventArgs e);

	/// <summary>
	/// Extends IDisposable. The second Draw overload takes the rectangle and both info structs by
	/// ref, so the adornment may change all three for the caller, and it reports its result as
	/// AdornmentFlags.
	/// </summary>
	public interface IAdornment : IDisposable
	{
		void RecalcLayout(AdornmentItem item, ref Rectangle rcClient, ref Rectangle rcClip, int param);
		void GetInternalOffset(IAdornment other, DockArea area, out int cx, out int cy);
		AdornmentFlags Flags { get; }
		IAdornmentHost Host { get; set; }
		Color Color { get; set; }
		void Draw(Graphics graphics, Rectangle rectangle, Color color);
		AdornmentFlags Draw(AdornmentItem item, IGraphicsEx graphics, ref Rectangle rectangle, ref AdornmentInfo info, ref PaintInfo pi);
	}

	public interface IAdornmentHost
	{
		void OnAdornmentDirty(bool layout, bool recalc);
		void RecalcLayout(bool recalc);
		void DrawElement(IGraphicsEx graphics, AdornmentElement element, ref Rectangle rect);
		IFrameAmbient FrameAmbient { get; }
		void SetElementInfo(AdornmentElement background, ElementColor ec);
	}

	/// <summary>
	/// Adds chart-level services to IAmbientDisplay. IFrameAmbient is the other interface built on
	/// IAmbientDisplay, so code that needs only display services can take either one.
	/// </summary>
	public interface IAmbient : IAmbientDisplay
	{
		void SetFocus();
		void Repaint(RepaintFlags flags);
		void PrepareGraphics(IGraphicsEx graphics);
		Color GetPaletteColor(int index);
		void GetSeriesAxes(int series, out AxisX axisX, out AxisY axisY);
		void AfterUserChange();
		AttributesBase GlobalAttributes { get; }
		bool RightToLeft { get; }
		ILegendItemCollection[] LegendBoxItems { get; }
		Color GetDefaultSeriesColor(int series);
		Font AmbientFont { get; }
		bool HasEvent { get; }
		void ReloadLegendBox();
	}

	public interface IAmbientDisplay
	{
		void ShowContextMenu(Point location, IUIObject uiObject, bool flag);
		Color GetElementColor(ElementColor element);
		int LogicalToPhysical(int value);
		void Repaint();
		ScaleInfoBase ScaleInfo { get; }
		string GetStringFromTable(string key);
		CultureInfo Culture { get; }
		bool DesignMode { get; }
		void UpdateScaleInfo(IGraphicsEx graphics, bool printing, Rectangle rect);
		ICommand GetCommand(CommandId id);
		void ShowPropertiesDialog(object context, int page);
		bool HasExtensions { get; }
	}

	public interface IBackgroundAdornment
	{
	}

	public interface IBorderAdornment
	{
	}

	public interface IBorderPainter
	{
		void DrawCorner(Graphics gr, Point location, ContentAlignment alignment);
		void DrawMiddle(Graphics gr, Rectangle rc, ContentAlignment alignment);
		Size GetSize(ContentAlignment alignment);
	}

	public interface IChartComponent
	{
	}

	public interface ICollectionEditable
	{
		void EndEdit();
	}

	public interface ICommand
	{
		int ID { get; }
		CommandStyles Style { get; }
		ISubCommandList SubCommands { get; }
		CommandStates State { get; set; }
		bool Checked { get; set; }
		bool Enabled { get; set; }
		ICommandCollection Commands { get; }
		string Text { get; set; }
		int ImageIndex { get; set; }
		int ParentIndex { get; }
		int Position { get; }
	}

	/// <summary>
	/// Declares its own Dispose without extending IDisposable, so a using statement cannot take an
	/// ICommandCollection; Dispose must be called directly.
	/// </summary>
	public interface ICommandCollection
	{
		bool PushCommand(object chart, int anchor, ICommand command, bool noMenu, IUIObject obj);
		void PushCommand(object chart, int anchor, ICommand command, Point pt, CommandEventHandler eventSink, CommandMenuFlags flags);
		void ShowCommandMenu(ICommand command, int anchor, object chart, Point pt, CommandEventHandler eventSink, CommandMenuFlags flags, IUIObject obj);
		int ReserveCommands(int count);
		void ResetReserved();
		bool IgnoreDirty { get; set; }
		void OnCommandEvent(CommandsEventArgs e);
		void OnCommandChange(object chart, int id, int parentId, int markerValueIndex, int seriesIndex);
		void OnDrawItem(Graphics graphics, Font font, int id, int parentID, int x, int y, int w, int h, DrawItemCmdState state, int itemIndex);
		void OnMeasureItem(MeasureItemCmdEventArgs e);
		void OnRederItem(RenderItemCmdEventArgs e);
		Image LoadImage(string name);
		bool IsReserved(int ID);
		ICommandPaint Painter { get; set; }
		bool DelayedInit(bool forceSerialization);
		void Init(ResourceSet rs, int imageStep, int firstCommandId, int lastCommandId, int reservedBase, ILinkHost linkHost);
		int Merge(ResourceSet rs, int count);
		void Remove(int index);
		ILinkHost LinkHost { get; }
		int GetCommandIndexFromID(int ID);
		Command GetCommandFromIndex(int index);
		int ProcessPush(object chart, int anchor, ICommand command, out int parentIndex);
		bool Interactive { get; set; }
		int GetGroupHead(ICommand command, out int off);
		event CommandEventHandler CommandEvent;
		event CommandEventHandler CommandChange;
		event DrawItemCmdEventHandler DrawItem;
		event MeasureItemCmdEventHandler MeasureItem;
		event RenderItemCmdEventHandler RenderItem;
		Font Font { get; }
		void Dispose();
		Command this[int id] { get; }
	}

	public interface ICommandPaint
	{
		Font Font { get; set; }
		CommandPaintStyle Style { get; set; }
		void Dispose();
		void Paint(ICommandCollection commands, IGraphicsEx gx, ref Rectangle itemRect, CommandPaintFlags cpf, ICommand command, HiliteFlags hf, ref CommandPaint gdi, int commandIndex, int submenu);
		void SetImage(Image image, int imageStep, int imageHeight);
		Size SizeFull { get; }
		Size SizeGap { get; }
		int SeparatorGap { get; }
		int SelectorBox { get; }
		void OnDrawItem(ICommandCollection cmds, DrawItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nCmd);
		void OnMeasureItem(ICommandCollection cmds, MeasureItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nCmd);
		void SyncSystem(bool p0, CommandStyles style);
	}

	public interface ICommandUI
	{
		void ShowMenu(object owner, Point position, ICommandCollection commands, ICommand command, CommandEventHandler handler, CommandMenuFlags flags, CommandEventHandler secondaryHandler, IUIObject uiOwner);
		Font MenuFont { get; }
		Size MenuCheckSize { get; }
		bool IsClient { get; }
	}

	public interface IConditionOwner
	{
		void ConditionChanged();
	}

	public interface IContainerX
	{
		Graphics CreateGraphics();
		void Invalidate(Rectangle rect);
		object Window { get; }
		string[] PaletteNames { get; }
	}

	/// <summary>
	/// Builds on IAmbient, so a data ambient also offers every chart-level and display service.
	/// </summary>
	public interface IDataAmbient : IAmbient
	{
		void InvalidatePoint(int point, GalleryProp galleryProp, bool layout, bool repaint, int series);
		void ScrollPlotArea(int amount, bool horizontal, bool relative);
		PropertyDescriptorCollection CurrentDataSourceColumns { get; }
		PropertyDescriptorCollection GetDataSourceColumns(object dataSource);
	}



	public interface IDataProvider
	{
		PropertyDescriptorCollection GetItemProperties();
		object Current { get; }
		int Position { get; set; }
		bool MoveNext();
		event DataChangedEventHandler DataChanged;
		int Count { get; }
		DataProviderFlags Flags { get; }
	}

	/// <summary>
	/// Extends IDataProvider and also exposes an inner IDataProvider through its DataProvider
	/// property.
	/// </summary>
	public interface IDataProviderEx : IDataProvider
	{
		bool DynamicSeriesIndex { get; }
		IDataProvider DataProvider { get; }
		FieldMapCollection TransformFieldMap(FieldMapCollection fieldMapCollection);
		PropertyDescriptorCollection PostColumnItems();
		FieldUsage CurrentFieldUsage { get; set; }
		bool ForceRandomData { get; set; }
		object GetDataSource(Chart chart);
		void SetDataSource(object dataSource);
		int Series { get; set; }
		int Points { get; set; }
	}

	public interface IDockableBar
	{
		bool Visible { get; }
		void Repaint();
	}

	public interface IDockableBarMouse
	{
		bool OnMouseDown(MouseEventArgs Arguments);
		bool OnMouseMove(MouseEventArgs Arguments);
		bool OnMouseUp(MouseEventArgs Arguments);
		void OnMouseLeave();
		void OnMouseEnter();
		void OnMouseHover();
		void OnCancel();
	}

	public interface IDualData
	{
		IData Data { get; }
		IDataEx RawData { get; }
	}

	public interface IEngine3D
	{
		void Polygon3D(object gx, Point3D[] gPts3, int count, Brush polyBrush, Pen polyPen);
		void DrawLine(IGraphicsEx gx, Pen pen, object x, object y, object z, object x2, object y2, object z2);
		bool IsVisible(int x, int y, int z, out Point3D visible);
		void Trapezoid(IGraphicsEx gx, Point3D startPoint, Point3D endPoint, object brushFill, object penBorder, Brush clippedBrush, Face face, object flag, int p8, object p9);
		void MoveTo3D(IGraphicsEx gx, int x1, object xyZero, int zFront);
		void LineTo3D(IGraphicsEx gx, object penBorder, int x1, int y1, int zFront);
		Point Project(ref Point3D point);
		void SelectColor(IGraphicsEx gx, Brush brush, Color color, BorderEffect effect);
		void Plane(IGraphicsEx gx, Point3D[] points, int count, Brush brushFill, Pen penBorder);
		void Cuboid(IGraphicsEx gx, Point3D pBeg, Point3D pEnd, Brush brushFill, Pen penBorder, Brush br, Face face, Flag3D flag);
		void Cylinder(IGraphicsEx gx, Point3D pBeg, Point3D pEnd, Brush brushFill, Pen penBorder, Brush br, Face face, Flag3D flag);
		void Cone(IGraphicsEx gx, Point3D pBeg, Point3D pEnd, Brush brushFill, Pen penBorder, Brush br, Face face, Flag3D flag, int angleBegin, int angleSweep);
		void Pyramid(IGraphicsEx gx, Point3D pBeg, Point3D pEnd, Brush brushFill, Pen penBorder, Brush br, Face face, Flag3D flag, int angleBegin, int angleSweep, int p10);
		int AngleY { get; }
		int AngleX { get; }
		bool Rotated { get; }
	}

	public interface IFrameAmbient : IAmbientDisplay
	{
		void UpdateMargin(RepaintFlags flags);

	}

	public interface IFrameClient
	{
		void LayoutClient(BarLayoutEventArgs args, LayoutClientState state);
	}

	public interface IGalleryDesign
	{
		void GetRandomData(double[] values, Random random, int series, int point, int maxSeries, int maxPoints);
		void SetRange(double min, double max);
		int DesiredSeries { get; }
		int DesiredPoints { get; }
		string GetLabel(int series);
	}

	public interface IGalleryType
	{
		void Reset();
		int GetNumSeries(int mListIndex);
		GalleryProp GetProperties(int mListIndex);
		object GetAttr(int mListIndex, GalleryAttribute attribute, object param, PaintMarkBase pm);
		void Paint(int mListIndex, PaintMarkBase pm, out int unitsPerSidePrev, out int unitsPerSideNext);
	}

	public interface IGalleryTypeEx
	{
		bool CanActivate(int gallery, int series);
		void Activate(int galleryIndex, bool activate, int p2, Chart chart);
	}

	/// <summary>
	/// Extends IDisposable and exposes the underlying Graphics through its Graphics property. Its
	/// DrawImage overloads take a point, a destination rectangle, or a point with a source
	/// rectangle.
	/// </summary>
	public interface IGraphicsEx : IDisposable
	{
		SizeF MeasureString(string text, Font font);
		object CurrentObject { get; set; }
		void FillRectangle(Brush brush, Rectangle rectangle);
		Graphics Graphics { get; }
		void DrawImage(Image imgLogo, int x, int y);
		void DrawImage(Image imgDev, Rectangle rcDev, int srcX, int srcY, int width, int height, GraphicsUnit unit, ImageAttributes ia);
		void DrawImage(Image chartImage, RectangleF rcChart);
		void DrawString(string sMessage, Font font, Brush textBrush, RectangleF rcWindow, StringFormat format);
		int GetFontHeight(Font legendFont);
		void DrawLine(Pen pen, int x1, int y1, int x2, int y2);
		void FillRectangle(Brush brush, int x, int y, int gutterWidth, int h);
		void DrawString(string text, Font font, Brush brush, int x, int y, StringFormat listFormat);
		void RenderToolBarCommand(object id, IUIObject uiObject, Rectangle rect);
		void DrawImage(Image image, int x, int y, Rectangle source);
		void DrawRectangle(Pen penBorder, int x, int y, int w, int h);
		SmoothFlags Smooth { get; set; }
		void FillPolygon(Brush aBrush, Point[] points);
		Region Clip { get; set; }
		GraphicsExCaps Caps { get; }
		void FillPath(Brush brushFill, GraphicsPath path);
		void DrawPath(Pen penBorder, GraphicsPath path);
		void DrawCurve(Pen penBorder, Point[] mPoints, int left, int right, float mTension);
		void FillRectangles(Brush gradient, Rectangle[] cells);
	}

	public interface IHighlightTarget
	{
		void OnHighlightChanged(object sender, HighlightEventArgs e);
	}

	public interface IHitTest
	{
		IHitTestElement HitTest(int x, int y);
	}

	public interface IHitTestElement
	{
		HitType HitType { get; }
		object ContextData { get; }
	}

	public interface ILabelCollection2
	{
		void Changed(int index, string text);
		void SetLabel(int paletteIndex, string label);
	}

	public interface ILabelOwner
	{
		void SetCollection(ILabelCollection2 _collection);
	}

	public interface ILegendBoxItem
	{
	}

	public interface ILegendItem
	{
		PointAttributes Attributes { get; }
	}

	public interface ILinkHost : IAmbient
	{

	}

	public interface IListPersist
	{
		int GetIndexes(out String[] indexes);
		void SetItem(int[] indices, object item);
		void EnumeratedItemToIndex(object item, out int[] indices, out object indexedValue);
		object ItemFromIndex(int[] indices);
	}

	public interface IMouseEventSink
	{
		void MouseDown(HitTestEventArgs e);
		void MouseUp(HitTestEventArgs e);
		void MouseMove(HitTestEventArgs e);
		void MouseClick(HitTestEventArgs e);
		void MouseDoubleClick(HitTestEventArgs e);
	}

	public interface IPaintDCHost
	{
	}

	public interface IPainter
	{
		void Paint(IGraphicsEx gx, Rectangle clipRect);
	}

	public interface IPersistBase
	{
		/// <summary>
		/// defaultValue = 0 is an optional parameter, so the compiler writes 0 into each call site
		/// that omits it; changing the default here does not reach callers built earlier.
		/// </summary>
		bool Serialize(string name, ref int val, int defaultValue = 0);
		bool Serialize(string name, ref short val, short defaultValue);
		bool Serialize(string name, ref double val, double defaultValue);
		bool Serialize(string name, ref float val, float defaultValue);
		bool Serialize(string name, ref Color val);
		bool Serialize(string name, ref Point val);
		bool Serialize(string name, ref Image val);
		bool Serialize(string name, ref Font font);
		/// <summary>
		/// Unlike the ref overloads, this one passes the value in and returns an Enum, so a caller
		/// keeps what it returns.
		/// </summary>
		Enum Serialize(string name, Enum enm, Enum defaultValue);
		PersFlags Flags { get; set; }
		int FileContents { get; set; }
		int FileVersion { get; set; }
		CultureInfo Culture { get; set; }
		EventHandler CreateObjectDelegate { get; set; }
		bool Serialize(string name, ref bool val, bool defaultValue);
		bool Serialize(string name, ref string val);
		/// <summary>
		/// The optional objFlags defaults to ObjFlags.None, which is 0.
		/// </summary>
		object Serialize(string name, object obj, string className, ObjFlags objFlags = ObjFlags.None);
		bool CanSerialize(string objName);
		bool OpenElement(string elmName);
		void CloseElement();
	}

	public interface IPersistable
	{
		void Serialize(bool saving, IPersistBase storage);
	}

	public interface IRequiresAmbient
	{
		void SetAmbient(IAmbient ambient);
	}

	public interface IRequiresFrameAmbient
	{
		void SetAmbient(IFrameAmbient value);
	}

	public interface IRequiresIndex
	{
		void SetIndex(int index);
	}

	/// <summary>
	/// EmbeddedResource implements this interface: GetInt and GetValue read stored values in
	/// sequence, while GetBitmap and Has look up an entry by name. Dispose is declared here without
	/// IDisposable, so a using statement cannot take it.
	/// </summary>
	public interface IResourceSource
	{
		int GetInt();
		Bitmap GetBitmap(string name);
		bool Has(string name);
		void Close();
		void Dispose();
		AdornmentElement GetValue();
	}

	public interface IToolBar
	{
		void Init(int[] items);
		bool HasItems { get; }
		ICommandCollection Commands { get; set; }
		bool Dirty { get; set; }
		ICollection Items { get; }
	}

	public interface IToolTipProvider
	{
		bool IsToolTipEnabled();
		string GetToolTipText(Point point);
	}

	/// <summary>
	/// Extends IHitTestElement, so every UI object also answers HitType and ContextData.
	/// IUIObjectTrack adds the Begin, Tracking and End trio for following the mouse.
	/// </summary>
	public interface IUIObject : IHitTestElement
	{
		int GetCommandMenu();
		void OnCommandEvent(object sender, CommandsEventArgs e, ref bool handled);
		object GetValue(UIValue value);
		bool MouseTrack(int x, int y);
		string GetString(UIString value);
	}

	public interface IUIObjectTrack : IUIObject
	{
		UITrackDirection BeginMouseTrack(int x, int y);
		void MouseTracking(int x, int y);
		void EndMouseTrack(int x, int y);
	}

	public interface IUIPaint
	{
		void PaintImage(IGraphicsEx gx, int img, HiliteFlags hilited, CommandStates state, ref Rectangle rect, ref CommandPaint cp);
		Size CalcSize(int gapLogical);
	}

	public class ImageBorderConverter
	{
	}

	/// <summary>
	/// Single bits with no zero member, so a default value of 0 names no mode.
	/// </summary>
	[Flags]
	public enum ImageMode
	{
		Stretch = 0x1,
		Watermark = 0x2,
		Clipped = 0x4,
		Center = 0x8,
		Tile = 0x10
	}

	public class InstanceDescriptorConverter
	{
	}


	public enum LayoutClientState
	{
		Layout,
		PreLayout,
		PreLayoutPaint,
		LayoutPaint
	}

	/// <summary>
	/// Single bits with no zero member; they combine with |, e.g. FullLayout | Print is 0x9.
	/// </summary>
	[Flags]
	public enum LayoutFlag
	{
		FullLayout = 0x1,
		IgnoreBars = 0x2,
		NoVisible = 0x4,
		Print = 0x8
	}

	[Flags]
	public enum LegendBoxStyles
	{
		ShowMenu = 0x1,
		Wordbreak = 0x2,
		HidePartial = 0x4,
		NoColor = 0x8,
		RightAlign = 0x10
	}

	[Flags]
	public enum LegendDirtyFlags
	{
		Recalc = 0x1,
		DockChanged = 0x2
	}



	public delegate void MeasureItemCmdEventHandler(object sender, MeasureItemCmdEventArgs e);


	/// <summary>
	/// None is zero among the bits; options combine with |, e.g. Collection | Indexed is 0x60.
	/// </summary>
	[Flags]
	public enum ObjFlags
	{
		Array = 0x1,
		Flatten = 0x2,
		NoTag = 0x4,
		NoType = 0x8,
		WithAssembly = 0x10,
		Collection = 0x20,
		Indexed = 0x40,
		TypedItems = 0x80,
		OriginalClassAttributes = 0x100,
		NonNull = 0x200,
		SerializePropertiesOnly = 0x400,
		DiscardDefaults = 0x800,
		None = 0,
		ValueOnly = 0x1000,
		Object = 0x2000,
		ClassNameAnyVersion = 0x4000,
		Simple = 0x8000,
		Polymorphic = 0x10000,
		Intrinsic = 0x20000,
		CreateThruAmbient = 0x40000,
		CreateIfMissing = 0x80000,
		NotCreateIfMissing = 0x100000,
		Unspecified = 0x200000,
		Initialize = 0x400000,
		Color = 0x800000
	}

	public enum PageOrientation
	{
		Default,
		Landscape,
		Portrait
	}

	/// <summary>
	/// Print and Printing are different bits (0x1 and 0x8), so testing one does not detect the
	/// other.
	/// </summary>
	[Flags]
	public enum PaintBar
	{
		Print = 0x1,
		Background = 0x2,
		Origin = 0x4,
		Printing = 0x8,
		NoBuffer = 0x10,
		Border = 0x20,
		Frame = 0x40,
		Client = 0x80,
		NoOffset = 0x100,
		Inversion = 0x200
	}

	/// <summary>
	/// A struct that holds an AdornmentInfo struct by value, so copying a PaintInfo copies its
	/// adornmentInfo too. gx, adornment and adornmentBack stay shared references.
	/// </summary>
	public struct PaintInfo
	{
		public IGraphicsEx gx;
		public Rectangle rBar;
		public PaintBar paintBar;
		public Rectangle rClient;
		public Rectangle rMain;
		public AdornmentInfo adornmentInfo;
		public IAdornment adornment;
		public IAdornment adornmentBack;
	}

	public class PaintMarkBase
	{
		public GalleryProp m_dwTypeProp;
		public bool IsFlag(AttributesFlags flag) { return default(bool); }
		public int m_firstPoint;
		public int m_lastPoint;
		public ScaleInfoBase m_scaleInfo;
		public int m_pointSign;
		public int m_currentPoint;
		public bool SelectPoint(int series, object currentPoint, bool p2) { return default(bool); }
		public void CreateGDIObjects(bool p0) { }
		public AttributesBase m_attributesThis;
		public ACCUMFLAG m_nAccumulate;
		public HighlightMode m_modeHighlight;
		public int m_firstSeries;
		public int m_lastSeries;
		public int m_seriesSign;
		public int m_currentSeries;
		public bool m_bDetecting;
		public void SelectSeries(int series) { }
		public bool IsMulti(MultiFlag flag) { return default(bool); }
		public void DetectLoop(int p0, int p1, int p2) { }
		public int GetNumberOfConsideredMultiGalleryGrids() { return default(int); }
		public AttributesBase m_currentAttributes;
		public Chart m_chart;
		public void LoadSeriesAttributes(object currentSeries) { }
		public void PrepareGallery(bool p0) { }
		public bool m_bAxis;
		public void SetupRectangles() { }
		public void RestoreRectangles() { }
		public PaintMarkFlags m_flags;
		public bool ShowMarkers { get; set; }
		public bool IsStyle(ChartStyles style) { return default(bool); }
		public bool m_detectStacked;
		public AttributesBase m_globalAttributes;
		public int m_nValues;
		public void BeginLoop() { }
		public bool m_bConnected;
		public bool m_bHitMarker;
		public void GetPointPos() { }
		public IEngine3D m_engine3D;
		public Point3D m_p3DMarker;
		public bool m_bPaint;
		/// <summary>
		/// SaveLoopPosition hands out two ints through out parameters, and EndLoop takes two ints
		/// of the same names in the same order.
		/// </summary>
		public void SaveLoopPosition(out int loopStart, out int loopEnd) { loopStart = default(int); loopEnd = default(int); }
		public bool DetectCheck() { return default(bool); }
		public int m_currentSeriesAttributes;
		public void ResetDetect() { }
		public void EndLoop(int loopStart, int loopEnd) { }
		public int m_xyWidth;
		public int m_wPaintBar;
		public IGraphicsEx m_gx;
		public AxesStyle m_axesStyle;
		public Axis m_axisY;
		public Axis m_axisX;
		public Pen CreateBorderPen(Color backColor, BorderEffect effect, out bool bDisposeLinePen) { bDisposeLinePen = default(bool); return default(Pen); }
		public bool m_rotatedView;
		public Pen CreatePenWithDimming(Line line, HighlightState highlightState) { return default(Pen); }
		public int m_xyValue;
		public int m_xyIndex;
		public int m_xyDist;
		public int m_minYPix;
		public int m_zWidth;
		public double m_dTotalSeries;
		public sbyte m_maxYPix;
		public double m_dMarkerValue;
		public int m_nSideBySide;
		public int m_nSide;
		public double m_dValue;
		public int m_xyZero;
		public void DimOrHighlight(int series, int point, bool p2) { }
		public bool m_bFirst;
		public int m_hiddenCount;
		public bool m_hidden;
		public Rectangle m_rcThisPane;
		public Outside m_clippedFlags;
		public Region m_regionClip;
		public int m_zDist;
		public void DrawMarker(int xVal, int yVal, object z, int diameter) { }
		public Region m_regionFull;
		public bool m_bBorders;
		public int m_xyLastValue;
		public Brush m_brushClipped;
		public Brush m_brushFill;
		public Pen m_penBorder;
		public double m_dTotalValueN;
		public double m_dTotalValueP;
		public int m_xDetect;
		public Outside m_clippedFlagsLast;
		public int GetMarkerPos(object currentSeries, int left, out double value) { value = default(double); return default(int); }
		public double m_minY;
		public double m_maxY;
		public double m_fZero;
		public Pen m_penMarker;
		public Point m_previousPoint;
		public bool m_hiddenLast;
		public MarkerShape m_nOriginalMarkerShape;
		public void DrawMarker(int x, int y, object z) { }
		public void PaintCurrentPointLabel(object point, bool p1) { }
		public int m_minXPix;
		public int m_maxXPix;
		public int m_nThisCluster;
		public int GetReqSeries(int iSeries) { return default(int); }
		public bool m_uniformSpacing;
		public double m_dXValue;
		public Bitmap m_bitmapDetect;
		public GraphicsEx m_gxUtil;
		public int m_yDetect;
		public AttributesBase m_attributesSeries;
		public AttributesBase m_markerAttributes;
		public PaneCollection m_panes;
		public void DrawFloorPlanes(Brush brush, int toPixel, int fromPixel) { }
		public AttributesBase AttributesGlobal { get; set; }
		public void EndPaint() { }
		public Color DimmedColor(Color color) { return default(Color); }
		public IHighlightManager m_highlightManager;
		public void SetHighlight(bool p0) { }
		public HighlightState m_highlightState;
		public void DrawMark(int markX, int markY, int markerSize, int markHeight, bool drawLine) { }
		public Rectangle m_rcChart;
		public bool IsHighlightEnabled() { return default(bool); }
		public Color MonochromeColor(Color colorText, HighlightState hls) { return default(Color); }
		public static void DrawMarker(GraphicsEx gx, int x, int y, int size, MarkerShape shape, SolidBrush brush, Pen pen, Pen pen2, bool p8, object p9, object p10, Color colPoint) { }
	}

	/// <summary>
	/// Single bits from 0x1 to 0x4000. AdornmentBase keeps three separate fields of this type.
	/// </summary>
	[Flags]
	public enum PainterFlags
	{
		InternalRect = 0x1,
		MaskExternal = 0x2,
		AdvancedDib = 0x4,
		InternalLine = 0x8,
		Matte = 0x10,
		Alpha = 0x20,
		GradientList = 0x40,
		ExternalCorners = 0x80,
		InternalRectExtra = 0x100,
		InternalRectObj = 0x200,
		MaskScale = 0x400,
		StockLoaded = 0x800,
		StockStyle = 0x1000,
		RoundedRectStock = 0x2000,
		ExtractBitmaps = 0x4000
	}


	public class PaneScaleInfo
	{
		public int seriesCount;
	}




	[Flags]
	public enum PersonalizeFlags
	{
		a = 0,
		c = 0x1,
		d = 0x2,
		e = 0x4,
		g = 0x8
	}

	/// <summary>
	/// A struct of three ints, so default(Point3D) is (0, 0, 0) and assignment copies the
	/// coordinates. IEngine3D.Project takes it by ref, so it works on the caller's own variable.
	/// </summary>
	public struct Point3D
	{
		public int x;
		public int y;
		public int z;
	}


	public delegate void PointLabelEventHandler(object sender, PointLabelEventArgs e);

	public class PointLabelOrganizer
	{
		public void Suspend() { }
		public void Resume() { }
	}


	public class ProcessUrlEventArgs : EventArgs
	{
		/// <summary>
		/// UIObject has a private setter, so the value given here is fixed for the life of these
		/// event args.
		/// </summary>
		public ProcessUrlEventArgs(IUIObject uiObject) { UIObject = uiObject; }
		public IUIObject UIObject { get; private set; }
	}

	public delegate void ProcessUrlEventHandler(object sender, ProcessUrlEventArgs e);

	/// <summary>
	/// Disabled is a bit (0x1) and None is 0, so a value can carry Disabled alongside other styles,
	/// e.g. Disabled | Labels is 0x11.
	/// </summary>
	[Flags]
	public enum RandomDataStyles
	{
		Disabled = 0x1,
		None = 0,
		FromValues = 0x2,
		NegativeValues = 0x4,
		XValues = 0x8,
		Labels = 0x10
	}

	public enum RandomFlags
	{
		None,
		Invalidate
	}

	public enum RealTimeAction
	{
		Append
	}

	[Flags]
	public enum RealTimeFlags
	{
		None = 0,
		TreeMode = 0x1,
		ExtendBuffer = 0x2,
		ListMode = 0x4,
		FastScroll = 0x8
	}

	public enum RealTimeMode
	{
		Scroll,
		Loop
	}

	public delegate void RenderItemCmdEventHandler(object sender, RenderItemCmdEventArgs e);

	public enum RenderTheme
	{
		Professional,
		Classic
	}

	/// <summary>
	/// Backed by long so that members up to ConfigChanged (0x2000000000000000) fit. All and
	/// Everything are both -1, with all 64 bits set, so either passes every mask test.
	/// </summary>
	[Flags]
	public enum RepaintFlags : long
	{
		Scale = 0x1,
		Layout = 0x2,
		LogScale = 0x4,
		LabelLayout = 0x8,
		Invalidate = 0x10,
		Background = 0x20,
		Data = 0x40,
		Limits = 0x80,
		Direction = 0x100,
		dpW = 0x200,
		SeriesStructure = 0x400,
		AttributesStructure = 0x800,
		AttributesContents = 0x1000,
		ChartRebuild = 0x2000,
		PanesNeedRecalculation = 0x4000,
		PanesNeedRepaint = 0x8000,
		DataTransform = 0x10000,
		AllObjects = 0x20000,
		Attributes = 0x40000,
		All = -1,
		ReLayout = 0x80000,
		AxisInvalidate = 0x100000,
		RecalcLayout = 0x200000,
		UpdateChart = 0x400000,
		Everything = -1,
		BkInformation = 0x800000,
		RedrawControls = 0x1000000,
		DisplayMode = 0x2000000,
		UpdateGallery = 0x4000000,
		UpdateSeries = 0x8000000,
		ClearAreaX = 0x10000000,
		ClearAreaY = 0x20000000,
		ClearGrids = 0x40000000,
		/// <summary>
		/// ClearAreas is 0x80000000, bit 31, which is still positive only because the enum is long.
		/// </summary>
		ClearAreas = 0x80000000,
		UpdateScaleX = 0x100000000,
		NotForEach = 0x200000000,
		UpdateScaleY = 0x400000000,
		UpdateColors = 0x800000000,
		UpdateLegend = 0x1000000000,
		None = 0,
		UpdateMetrics = 0x2000000000,
		UpdateManager = 0x4000000000,
		UpdateMetricsX = 0x8000000000,
		UpdateMetricsY = 0x10000000000,
		Zoom = 0x20000000000,
		UpdateScroll = 0x40000000000,
		LocationX = 0x80000000000,
		Repaint = 0x100000000000,
		ContainerHook = 0x200000000000,
		Recalc = 0x400000000000,
		Bubble = 0x800000000000,
		MarginTop = 0x1000000000000,
		MarginRight = 0x2000000000000,
		MarginBottom = 0x4000000000000,
		MarginLeft = 0x8000000000000,
		InvalidateData = 0x10000000000000,
		DisableAnimation = 0x20000000000000,
		FullPoints = 0x40000000000000,
		ImmediateScrolling = 0x80000000000000,
		PreservePoints = 0x100000000000000,
		DrawArea = 0x200000000000000,
		ReliefUpdated = 0x400000000000000,
		Behind = 0x800000000000000,
		UpdateData = 0x1000000000000000,
		ConfigChanged = 0x2000000000000000,
		/// <summary>
		/// Chrome through UpdateSurface reuse the values of Scale through dpW (0x1 to 0x200):
		/// Chrome equals Scale and UpdateSurface equals dpW. A mask test cannot tell such a pair
		/// apart, and ToString may print either name.
		/// </summary>
		Chrome = 0x1,
		NeededInit = 0x2,
		AxesAndView = 0x4,
		Reclip = 0x8,
		UpdateComputedValues = 0x10,
		UpdateDataRange = 0x20,
		HighQuality = 0x40,
		Legend = 0x80,
		Recalculate = 0x100,
		UpdateSurface = 0x200
	}


	[Flags]
	public enum ScaleFlags
	{
		Print = 0x1,
		Floor = 0x2,
		EvenSpacing = 0x4
	}

	public class SeriesIndexConverter
	{
	}

	public class SimpleBorderConverter
	{
	}

	public enum SmoothFlags
	{
		None
	}


	[Flags]
	public enum TitleFlags
	{
		PlotAreaOnly = 0x1,
		Hidden = 0x2,
		Floating = 0x4,
		FixedDock = 0x8,
		RichText = 0x10
	}

	[Flags]
	public enum ToolBarFlags
	{
		Hidden = 0x1,
		Dirty = 0x2,
		InCommand = 0x4,
		Vertical = 0x8,
		TextOnly = 0x10,
		SyncSelectors = 0x20
	}

	/// <summary>A read-only column of a data provider, with the type the provider found for it.</summary>

	public enum UIString
	{
		Default,
		Id,
		Title,
		Hint,
		Name,
		Info,
		Description,
		Text,
		SelectCommand,
		QualifiedName,
		Designer
	}

	[Flags]
	public enum UITrackDirection
	{
		Horizontal = 0x1,
		Vertical = 0x2,
		Arrow = 0x4
	}

	public enum UIValue
	{
		Link,
		FillColor,
		Series,
		Point,
		PointFirstColor,
		EditCollection,
		Color,
		TitleColor,
		MarkupColor,
		MarkupLink,
		MarkupTextColor
	}

	public enum UsedMargins
	{
		Bottom,
		Top,
		Left,
		Right
	}

	/// <summary>On which sides a point falls outside the plot area.</summary>
	[Flags]
	public enum Outside
	{
		None = 0,
		Left = 0x1,
		Right = 0x2,
		Up = 0x4,
		Down = 0x8,
		/// <summary>
		/// Horizontal is Left | Right (0x3) and Vertical is Up | Down (0xC). (value &amp;
		/// Outside.Horizontal) != 0 holds for a point off either side, e.g. Left | Up (0x5) tests
		/// true for both groups.
		/// </summary>
		Horizontal = Left | Right,
		Vertical = Up | Down
	}

	public enum Flag3D
	{
		None,
		Horizontal,
		InternalBorder,
		CubeExactBorder
	}

	/// <summary>
	/// Sequential, not bit flags: InBetween is 0 and the default, and None is 6.
	/// </summary>
	public enum PaintMarkFlags
	{
		InBetween,
		NoHighlightAttr,
		NewBrush,
		NewPen,
		HighlightPoint,
		HighlightMarker,
		None,
		UseXData
	}

	/// <summary>
	/// Sequential, not bit flags: AnchorLeft is 0 and StretchVertical is 3.
	/// </summary>
	public enum SegmentFlags
	{
		AnchorLeft,
		StretchHorizontal,
		AnchorTop,
		StretchVertical
	}

	public enum OpenHighLowClose
	{
		Low,
		Open,
		Close,
		High
	}

	public enum ExtensionTarget
	{
		Keyboard
	}

	/// <summary>
	/// Not marked [Flags]: Measure is 0 and Inner is 1.
	/// </summary>
	public enum BorderFlags
	{
		Measure,
		Inner
	}


	/// <summary>
	/// Valid is 0, meaning none of the other bits is set. Test it with ==, since (status &amp;
	/// Valid) is zero for every status; Invalid | Expired is 0x3.
	/// </summary>
	[Flags]
	public enum LicenseStatus
	{
		Valid = 0,
		Invalid = 0x1,
		Expired = 0x2
	}

	/// <summary>
	/// None is 0; the two capabilities are separate bits, reported together as 0x3 when both are
	/// present.
	/// </summary>
	[Flags]
	public enum GraphicsExCaps
	{
		None = 0,
		HasNativeLineCap = 0x1,
		HasNativeLineJoin = 0x2
	}

	public enum GalleryAttrFlag
	{
		XData,
		IniData
	}



	public enum CommandEventNotify
	{
		Click,
		Size
	}

	public class AdornmentHelper
	{
		public static IResourceSource Override(IResourceSource source, string text) { return default(IResourceSource); }
		public static bool IsVertical(DockArea userArea) { return default(bool); }
		public static void FillBackground(ref PaintInfo pi, ref Rectangle backrect, IAdornment adornmentBack, Color clrBack) { }
	}

	public class SimpleBorderCore
	{
		public static void DrawEdge(IGraphicsEx gx, ref Rectangle r, BorderCoreType bt, BorderCoreFlag fFlags, Color frameColor, bool p5) { }
		public static void CalcEdge(ref Rectangle rcEdge, BorderCoreType bt, BorderCoreFlag fFlags, bool p3) { }
	}

	public class PolygonBuilder
	{
		public static int ClipToBand(Point3D[] pts3, Point3D[] gPts3, int yPix, int oldYPix, int cornerCount) { return default(int); }
	}

	public class NameMapper
	{
		public static string Map(string name) { return default(string); }
	}

	/// <summary>Names of types and assemblies as the persistence streams write them.</summary>
	public static class AssemblyNameFormatter
	{
		/// <summary>Whether a value of the type is written as text (numbers, strings, dates, enums, colours).</summary>
		public static bool IsSimpleType(Type type)
		{
			// IsPrimitive covers bool, char, the integer types, float, double, IntPtr and UIntPtr.
			// decimal, DateTime and Color are not primitive, so they are listed separately; any
			// other type, including Guid, TimeSpan and nullable types such as int?, gives false.
			return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime) || type == typeof(Color);
		}

		/// <summary>
		/// fullName true gives the full display name with version, culture and public key token;
		/// false gives the simple name only.
		/// </summary>
		public static string GetAssemblyName(Assembly a, bool fullName) { return fullName ? a.FullName : a.GetName().Name; }
		/// <summary>
		/// The flag runs the other way from GetAssemblyName: simpleNames true gives the simple
		/// name, so GetAssemblyString(a, true) equals GetAssemblyName(a, false).
		/// </summary>
		public static string GetAssemblyString(Assembly a, bool simpleNames) { return simpleNames ? a.GetName().Name : a.FullName; }
	}

	public class LineControl
	{
		public static bool IsDash(Pen penGrid) { return default(bool); }
	}

	/// <summary>
	/// The chart's licence check: the status of the licence the chart runs under, and whether
	/// its notice shows. No licence is installed with this build, so the status is Invalid
	/// and the notice shows unless a caller suppresses it for a moment (an export snapshot).
	/// </summary>
	public class LicenseChecker
	{
		/// <summary>
		/// Static, so one value is shared by every checker in the process; SetPrompted writes it.
		/// </summary>
		static bool prompted;
		readonly Chart chart;
		/// <summary>
		/// Count of outstanding SuppressNotice calls; the notice is hidden while it is above zero.
		/// </summary>
		int suppressed;

		internal LicenseChecker(Chart chart) { this.chart = chart; }

		internal static void SetPrompted(bool value) { prompted = value; }

		/// <summary>
		/// Calls nest: two SuppressNotice calls need two RestoreNotice calls before the notice
		/// shows again.
		/// </summary>
		internal void SuppressNotice() { suppressed++; }
		/// <summary>
		/// Stops at zero, so a RestoreNotice without a matching SuppressNotice changes nothing.
		/// </summary>
		internal void RestoreNotice() { if (suppressed > 0) suppressed--; }

		/// <summary>The licence status.</summary>
		internal LicenseStatus l() { return LicenseStatus.Invalid; }

		/// <summary>
		/// Masks the status with Invalid | Expired. With l() giving Invalid the mask is nonzero, so
		/// the result is true exactly when suppressed is 0: false after one SuppressNotice, and
		/// true again after the matching RestoreNotice.
		/// </summary>
		internal bool ShowNotice { get { return suppressed == 0 && (l() & (LicenseStatus.Invalid | LicenseStatus.Expired)) != 0; } }

		internal string GetInfo()
		{
			string extra;
			// The chart's CheckLicense returns the main text and may hand back a second part
			// through extra.
			string key = chart.CheckLicense(out extra);
			// A null extra yields the key alone; otherwise the two are joined with one space, so
			// key "K" and extra "X" give "K X".
			return extra == null ? key : key + " " + extra;
		}
	}

	public class DateParser
	{
		public static bool TryParse(string token, string dateFormat, CultureInfo culture, out DateTime date) { date = default(DateTime); return default(bool); }
	}


	/// <summary>
	/// Not marked [Flags] and numbered from zero, so PaintBackground is 0 and is DockableBar.Flags'
	/// starting value. Combining with | collides: AdornmentGrabber | InteractiveOnly is 3, which is
	/// SupportTitles.
	/// </summary>
	public enum BarFlags
	{
		PaintBackground,
		AdornmentGrabber,
		InteractiveOnly,
		SupportTitles
	}


	/// <summary>
	/// Implicitly numbered: Stacked is 0 and the default, and None is 1.
	/// </summary>
	public enum ACCUMFLAG
	{
		Stacked,
		None,
		PerValue,
		ReplacePercentage,
		Accumulate,
		PerSeries
	}

	public enum HighlightMode
	{
		Never
	}


	public class ConditionalAttributesCollection : ArrayList, IDisposable
	{
		/// <summary>
		/// Disposes each element that implements IDisposable and skips the rest, including null
		/// entries, for which as gives null. The list keeps its items afterwards. An item whose
		/// Dispose changes this list makes the ArrayList enumerator throw
		/// InvalidOperationException.
		/// </summary>
		public void Dispose() { foreach (object o in this) { IDisposable d = o as IDisposable; if (d != null) d.Dispose(); } }
		public void Recalculate() { }
	}



	public class ResourceLookup
	{
		public ResourceLookup(ResourceSet rsPrompt, Type ownerType) { }
		public Label Label(string name) { return default(Label); }
		public ComboBox ComboBox(string name) { return default(ComboBox); }
		internal CommandDropDown ColorComboBox(string name, CommandCollection commands, int p2, int colorArgb) { return default(CommandDropDown); }
		public CheckBox CheckBox(string name) { return default(CheckBox); }
		internal GroupBox GroupBox(string name, CheckBox checkGridlines, Label lbTickmark, ComboBox cbTickmark, Label lbGridColor, CommandDropDown cbGridColor, Label lbGridStyle, ComboBox cbGridStyle, Label lbGridWeight, ComboBox cbGridWeight, CheckBox checkInterlaced, Label lbInterlacedColor, CommandDropDown cbInterlacedColor) { return default(GroupBox); }
		public TextBox TextBox(string name) { return default(TextBox); }
		public NumericUpDown NumericUpDown(string name) { return default(NumericUpDown); }
		public GroupBox GroupBox(string name, Label lbStep, TextBox textStep, Label lbMin, TextBox textMin, Label lbMax, TextBox textMax, Label lbDecimals, NumericUpDown udDecimals, Label lbFormat, ComboBox cbFormat, CheckBox checkLogarithmic) { return default(GroupBox); }
		public GroupBox GroupBox(string name, CheckBox check2Levels, Label lbLabelAngle, ComboBox cbLabelAngle) { return default(GroupBox); }
	}

	/// <summary>
	/// Reads a named resource stream embedded in this assembly (images and the values stored
	/// with them). A resource the assembly does not carry reads as empty.
	/// </summary>
	public class EmbeddedResource : IResourceSource
	{
		/// <summary>
		/// Null when the assembly has no resource of that name; each member checks for that case.
		/// </summary>
		readonly ResourceSet set;
		/// <summary>
		/// Index of the next entry GetInt returns from values; it only grows.
		/// </summary>
		int position;
		/// <summary>
		/// Every non-bitmap entry of the set, in the order the set's enumerator yields them;
		/// bitmaps are looked up by name instead.
		/// </summary>
		readonly ArrayList values = new ArrayList();

		public EmbeddedResource(string prefix, string name)
		{
			// The manifest name is prefix + name + ".resources", with a null prefix read as empty.
			// Prefix "Skins." and name "Blue" give "Skins.Blue.resources", which must match the
			// embedded name exactly.
			Stream s = typeof(EmbeddedResource).Assembly.GetManifestResourceStream((prefix ?? string.Empty) + name + ".resources");
			if (s != null) {
				// The ResourceSet reads the stream; Close later releases the set.
				set = new ResourceSet(s);
				foreach (DictionaryEntry e in set)
					if (!(e.Value is Bitmap))
						values.Add(e.Value);
			}
		}

		/// <summary>
		/// True only when the set is loaded and holds a non-null entry of that name, whether a
		/// bitmap or not.
		/// </summary>
		public bool Has(string name) { return set != null && set.GetObject(name) != null; }
		/// <summary>
		/// as Bitmap gives null both when the name is absent and when its entry is of some other
		/// type.
		/// </summary>
		public Bitmap GetBitmap(string name) { return set == null ? null : set.GetObject(name) as Bitmap; }
		/// <summary>
		/// Returns the next stored value and advances. Past the end, or with no set, it returns 0
		/// without advancing. Convert.ToInt32 throws on a value it cannot convert, such as
		/// non-numeric text.
		/// </summary>
		public int GetInt() { return position < values.Count ? Convert.ToInt32(values[position++]) : 0; }
		/// <summary>
		/// Casts the next integer; 0, which is also the value returned past the end, is Background.
		/// </summary>
		public AdornmentElement GetValue() { return (AdornmentElement)GetInt(); }
		/// <summary>
		/// With no set loaded there is nothing to close.
		/// </summary>
		public void Close() { if (set != null) set.Close(); }
		public void Dispose() { Close(); }
	}

	public class ResourceSetOptimized : ResourceSet
	{
	}

	public class Attributes3D
	{
		public bool Cluster { get; set; }
		public int AngleX { get; set; }
		public int AngleY { get; set; }
		public bool Rotated { get; set; }
		public bool Enabled { get; set; }
		public int Depth { get; set; }
		public Attributes3D(Chart chart) { }
	}

	/// <summary>Walks the commands of a collection in order.</summary>
	public class CommandEnumerator : IEnumerator
	{
		readonly CommandCollection commands;
		/// <summary>
		/// -1 means before the first command; the first MoveNext steps to 0.
		/// </summary>
		int index = -1;

		public CommandEnumerator(CommandCollection commands) { this.commands = commands; }
		/// <summary>
		/// Reads commands[index] with no check of its own, so read it only after MoveNext has
		/// returned true.
		/// </summary>
		public object Current { get { return commands[index]; } }
		/// <summary>
		/// Count is read on each call, so the walk sees the collection's current size. Past the
		/// end, index keeps growing and each call returns false; for three commands the calls
		/// return true, true, true, then false.
		/// </summary>
		public bool MoveNext() { return ++index < commands.Count; }
		/// <summary>
		/// Returns to before the first command, so the next MoveNext starts again at 0.
		/// </summary>
		public void Reset() { index = -1; }
	}

	public class AxisEventArgs : EventArgs
	{
		public AxisEventArgs(object axis) {  }
	}


	public interface ILegendBoxItemCollection
	{
	}

	public interface IHitTestClient
	{
		IHitTest GetHitTestSourceForClient();
	}


	internal interface IGalleryTypeHitTest
	{
		bool HitTest(int gallerySeriesIndex, MarkHitDetector detector, int x, int y, out IUIObject iuiResult);
	}

	public class AmbientUtils
	{
		public static void SetAmbient(object itemAttr, IAmbient ambient) {  }
	}
}
