using System;

namespace DravoTec.WinForms
{
	/// <summary>The chart types.</summary>
	public enum Gallery
	{
		None = 0,
		Lines,
		Bar,
		Area,
		Scatter,
		Pie,
		Curve,
		Step,
		Bubble,
		Pareto,
		HighLowClose,
		OpenHighLowClose,
		Candlestick,
		Surface,
		Contour,
		Radar,
		CurveArea,
		Doughnut,
		Pyramid,
		Cube,
		Gantt
	}

	/// <summary>How series stack.</summary>
	public enum Stacked
	{
		No = 0,
		None = 0,
		Normal = 1,
		Stacked100 = 2
	}

	public enum BarShape
	{
		Rectangle,
		Square,
		Cylinder,
		Cone,
		Pyramid
	}

	public enum AxisFormat
	{
		General,
		Number,
		Currency,
		Scientific,
		Percentage,
		Date,
		LongDate,
		Time,
		DateTime
	}

	public enum TickMark
	{
		None,
		Outside,
		Inside,
		Cross
	}

	public enum MarkerShape
	{
		None,
		Rect,
		Circle,
		Triangle,
		Marble,
		Diamond,
		Cross,
		FilledCircle
	}

	/// <summary>
	/// Axis style bits. Default is the set of automatic behaviours an axis starts with (and the
	/// value callers assign to restore it).
	/// </summary>
	[Flags]
	public enum AxisStyles
	{
		None = 0,
		Hide = 0x1,
		Inverted = 0x2,
		ForceZero = 0x4,
		AutoScale = 0x8,
		Show2Levels = 0x10,
		AutoLabelLayout = 0x20,
		GridFront = 0x40,
		Staggered = 0x80,
		Notify = 0x100,
		Notification = Notify,
		SingleLine = 0x200,
		HideText = 0x400,
		AutoMinorStep = 0x2000,
		AutoFirstLabel = 0x8000,
		AutoCenter = 0x80000,
		AllowHalf = 0x200000,
		ShowIntermediateLogLabels = 0x400000,
		HighlightValues = 0x800000,
		DetectArea = 0x2000000,
		BreakZero = 0x4000000,
		FixRightAligned = 0x8000000,
		Default = AutoScale | AutoLabelLayout | AutoMinorStep | AutoFirstLabel | AutoCenter | AllowHalf | ShowIntermediateLogLabels | HighlightValues | DetectArea | BreakZero | FixRightAligned
	}

	/// <summary>Where a bar (legend, toolbar, title) docks, numbered as the forms' dock styles.</summary>
	public enum DockArea
	{
		None = 0,
		Top = 1,
		Bottom = 2,
		Left = 3,
		Right = 4
	}

	/// <summary>The chart's commands; their numbers start at the chart's command base.</summary>
	public enum CommandId
	{
		EditTitle = 29440,
		Color,
		Gallery,
		PointLabels,
		Line,
		BringSeriesToFront,
		SendSeriesToBack,
		Options,
		Font,
		TextColor,
		ToolLeft,
		AxisGrid,
		Axis2Levels,
		AxisVertical,
		AxisInterlaced,
		ContextMenuAxis,
		CompactDay,
		CompactMonth,
		CompactQuarter,
		CompactYear,
		AxisShowLabels,
		AxisVisible,
		ShowText
	}
}

namespace DravoTec.WinForms.Internal
{
	[Flags]
	public enum AttributesFlags
	{
		None = 0,
		Show3D = 0x1,
		EachBar = 0x2,
		Horizontal = 0x4,
		Visible = 0x8,
		DrawLines = 0x10,
		DrawBetweenSegments = 0x20,
		InternalBorder = 0x40,
		Cluster = 0x80
	}
}
