/*
 * Partial Axis class that holds an axis's scale state and handles its interactive side: the
 * embedded scroll bar, context menu, command handling, tooltip strings and highlighting. Its scale
 * state is the user settings, a validated data range (minValidated..maxValidated), a visible view
 * range (minView..maxView), pixels-per-unit and steps. UpdateScrollBar creates the scroll bar on
 * first use and sizes it from the view and data spans, and PaintAxis then draws it beside the axis
 * line. The scroll bar reports movement back through UpdateScrollPosition, which sets
 * ScrollPosition and raises the chart's user-scroll event. The isHovered flag steers hit typing,
 * mouse tracking and highlighting, and the hovered dataPosition is the context value that
 * IsHighlight reads back.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Text;
using System.Drawing.Imaging;
using System.Globalization;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;
using System.Xml.Serialization;

namespace DravoTec.WinForms
{
	#region Axis class
	[TypeConverter(typeof(ExpandableObjectConverter))]
	/// <summary>
	/// Contains all properties related to an axis, including the scale attributes, the axis label
	/// attributes, the related grid lines, the title and the labels.
	/// </summary>
	public abstract partial class Axis: AxisSectionBase, IPersistable, ILegendItemCollection, IScrollBarContainer, IUIObjPaint, IUIObjectTrack, IHighlightObject, IRequiresAmbient, IRequiresIndex, IDisposable
	{
		#region private members
		internal const int DefaultLabelSpacing = 40;
		internal const int TickMarkLength = 6;
		const int MinGridSpacing = 1;
		const int MaxLabelSteps = 100;
		const int ScrollBarThickness = 4;
		const double LabelSpacingFactor = 1.5;
		const int CompactMenuId = 29558;
		bool isPrimary;
		int axisIndex;
		AmbientFont ambientFont;
		private Line line;
		AxisPosition axisPosition;
		int separation;
		bool autoScale;
		RepaintFlags repaintFlags;
		AxisStyles axisStyles;
		double minSetting;
		double maxSetting;
		double minValidated;
		double maxValidated;
		double minView;
		double maxView;
		double calculatedPixelsPerUnit;
		double pixelsPerUnit;
		double logBase;
		IAxisScale axisData;
		double stepSetting;
		double minorStep;
		double paddingSize;
		double[] customSteps;
		/// <summary>
		/// Zero means no scrolling pages, and ShouldShowScrollBar then hides the scroll bar.
		/// </summary>
		int scrollPageCount;
		int scrollOffset;
		/// <summary>
		/// Created lazily in UpdateScrollBar; PaintAxis and the mouse-track methods use it without
		/// a null check, so UpdateScrollBar has to run before them.
		/// </summary>
		EmbeddedScrollBar embeddedScrollBar;
		bool zoomed;
		double pixelsPerUnitBeforeZoom;
		ValueFormat labelsFormat;
		ValueFormat dataFormat;
		/// <summary>
		/// Label slot width in data units; GetString divides the hovered position by it to find a
		/// custom label index.
		/// </summary>
		double labelValue;
		double scaleUnit;
		int firstLabel;
		short labelAngle;
		double lineSpacing;
		int maxSizePercentage;
		StringTrimming labelTrimming;
		Title title;
		ILabelCollection keyLabelCollection;
		ILabelCollection customLabels;
		AxisSectionCollection sections;
		CustomGridLineCollection customGridLines;
		/// <summary>
		/// PaintAxis trims the paint area along the axis by these two amounts before placing the
		/// scroll bar.
		/// </summary>
		int paneOffsetFromMin;
		int endPadding;
		Rectangle paintRect;
		bool isHovered;
		/// <summary>
		/// NaN means no hovered data position; it is handed out boxed as ContextData and unboxed as
		/// a double in IsHighlight.
		/// </summary>
		double dataPosition;
		#endregion
		#region private methods
		/// <summary>
		/// Caps the zoom factor so that, when auto-scrolling, one pixelsPerUnit span never takes
		/// up less than the available pixels; otherwise returns dDesp unchanged.
		/// </summary>
		private double ComputeScaledLimit(ScaleInfoBase scaleInfo, double dDesp, int nPixels)
		{
			if (IsAutoScrolling(scaleInfo))
			{
				// Example: with 200 pixels and 40 physical pixels per unit the limit is 5, so a
				// requested 8 is cut to 5.
				double dLimit = nPixels / scaleInfo.LogicalToPhysical(pixelsPerUnit);
				if (dLimit < dDesp)
					dDesp = dLimit;
			}
			return dDesp;
		}
		/// <summary>
		/// Returns 0 unless auto-scrolling with a nonzero step; otherwise returns how many steps of
		/// the scale span lie beyond what x pixels can show, rounded up and never negative.
		/// </summary>
		private int ComputeLabelCount(ScaleInfoBase scaleInfo, int x, double step)
		{
			int dwStart = 0;
			if (IsAutoScrolling(scaleInfo))
			{
				double dValuePixels = Math.Abs(ToScaleValue(maxValidated) - ToScaleValue(minValidated));
				if (step != 0d)
				{
					double dInterval = scaleInfo.LogicalToPhysical(pixelsPerUnit);
					// x / dInterval is the number of units visible in x pixels. Example: span 100,
					// x 400, 10 pixels per unit, step 10 gives (100 - 40) / 10 = 6.
					dwStart = (int)GeometryMath.CeilingTolerant((dValuePixels - x / dInterval) / step);
					dwStart = Math.Max(dwStart, 0);
				}
			}
			return dwStart;
		}
		bool ShouldShowScrollBar(ScaleInfoBase scaleInfo)
		{
			// True only for the ScrollBars chart style on screen with at least one scrolling page;
			// printing never shows it.
			if (scaleInfo.IsStyle(ChartStyles.ScrollBars) && !scaleInfo.IsPrinting)
				return scrollPageCount != 0;
			else
				return false;
		}
		private void UpdateScrollBar(ScaleInfoBase scaleInfo, int x)
		{
			if (embeddedScrollBar == null)
				this.embeddedScrollBar = new EmbeddedScrollBar(this);
			EmbeddedScrollBar.Flags flags = EmbeddedScrollBar.Flags.DrawBox;
			if (IsHorizontal(scaleInfo))
				flags |= EmbeddedScrollBar.Flags.Horz;
			// The position is set before Initialize so the bar is laid out at the current offset.
			this.embeddedScrollBar.Position = scrollOffset;
			// The visible fraction is the view span over the data span, e.g. a view of 0..25 over
			// data of 0..100 gives 0.25. If maxValidated equals minValidated the division gives infinity
			// or NaN.
			embeddedScrollBar.Initialize(x, (maxView - minView) / (maxValidated - minValidated), scrollPageCount, flags);
		}
		/// <summary>
		/// Only reads ai. Places an 8-pixel scroll bar strip one pixel off the axis line, on the
		/// side chosen by orientation and whether the axis is opposed, and paints it.
		/// </summary>
		private void PaintAxis(MarkHitDetector detector, Rectangle Area, ref AxisPaintInfo ai)
		{
			ScaleInfoBase scaleInfo = detector.m_scaleInfo;
			Rectangle box;
			int zValue;
			bool bOpposed;
			if (!scaleInfo.m_bHorizontal)
			{
				// On vertical axes Y moves by endPadding alone while the height loses both
				// amounts.
				Area.Y += endPadding;
				Area.Height -= paneOffsetFromMin + endPadding;
			}
			else
			{
				Area.X += paneOffsetFromMin;
				Area.Width -= paneOffsetFromMin + endPadding;
			}
			zValue = ai.xyAxis;
			// With an embedded scroll bar, the axis coordinate is moved by the wall thickness, in
			// opposite directions for horizontal and vertical axes.
			if (ai.bEmbeddedScroll)
			{
				if (ai.bHorz)
					zValue += ai.nWall;
				else
					zValue -= ai.nWall;
			}
			bOpposed = IsOpposed(scaleInfo);
			if (bOpposed)
			{
				// Opposed axes are shifted by the 3D depth offset, both the area and the axis
				// coordinate.
				Area.Offset(scaleInfo.m_zDesp, -scaleInfo.m_zDesp);
				if (!ai.bHorz)
					zValue += scaleInfo.m_zDesp;
				else
					zValue -= scaleInfo.m_zDesp;
			}
			if (!ai.bHorz)
			{
				if (bOpposed)
					box = new Rectangle(zValue - 8 - 1, Area.Y, 8, Area.Height);
				else
					box = new Rectangle(zValue + 1, Area.Y, 8, Area.Height);
			}
			else
			{
				if (bOpposed)
					box = new Rectangle(Area.X, zValue + 1, Area.Width, 8);
				else
					box = new Rectangle(Area.X, zValue - 8 - 1, Area.Width, 8);
			}
			IAmbientDisplay display = (IAmbientDisplay)Ambient;
			Color backColor = display.GetElementColor(ElementColor.PlotArea);
			// A fully transparent plot-area color falls back to the chart background so the bar is
			// not drawn on a transparent color.
			if (backColor.A == 0)
				backColor = display.GetElementColor(ElementColor.Background);
			Color axisColor = line != null ? line.Color : display.GetElementColor(ElementColor.Axis);
			embeddedScrollBar.Paint(detector.m_gx, backColor, axisColor, ref box);
		}
		/// <summary>
		/// Estimates the widest date label by measuring probe dates rather than every value. The
		/// en-US text of a reference date is tested for 'M' and 'D' to choose which probes to run.
		/// </summary>
		private Size MeasureLabels(IGraphicsEx gs, Font font, ValueFormat Format)
		{
			Size labelSize;
			Size retV;
			int max;
			DateTime now = new DateTime(1970, 12, 21);
			DateTime old = now;
			bool bDay = false;
			retV = GetLabelSize(gs, font, ChartUtil.DateToValue(now), 0d, Format);
			CultureInfo ci = new CultureInfo("en-US");
			string tmp = Format.FormatDateTime(now, ci);
			if (tmp.IndexOf('M') != -1)
			{
				bDay = true;
				// Six more days cover all seven weekdays; old keeps the day whose label set a new
				// maximum width.
				for (max = 0; max < 6; max++)
				{
					now = now.AddDays(1);
					labelSize = GetLabelSize(gs, font, ChartUtil.DateToValue(now), 0d, Format);
					if (labelSize.Width > retV.Width)
						old = now;
					retV = new Size(Math.Max(labelSize.Width, retV.Width), Math.Max(labelSize.Height, retV.Height));
				}
			}
			if (tmp.IndexOf('D') == -1)
				return retV;
			DateTime tmpOld = old;
			// Day 21..27 exists in every month, so building each month of the year with old.Day
			// cannot throw.
			for (max = 1; max <= 12; max++)
			{
				now = new DateTime(old.Year, max, old.Day);
				labelSize = GetLabelSize(gs, font, ChartUtil.DateToValue(now), 0d, Format);
				if (labelSize.Width > retV.Width)
					tmpOld = now;
				retV = new Size(Math.Max(labelSize.Width, retV.Width), Math.Max(labelSize.Height, retV.Height));
			}
			if (!bDay)
				return retV;
			// Combines the widest month with the widest weekday: starting at day 12 of that month
			// it steps at most six days to reach old's weekday, then measures that date.
			now = new DateTime(1970, tmpOld.Month, 12);
			for (max = 0; max < 7; max++)
			{
				if (now.DayOfWeek == old.DayOfWeek)
					break;
				now = now.AddDays(1);
			}
			labelSize = GetLabelSize(gs, font, ChartUtil.DateToValue(now), 0d, Format);
			retV = new Size(Math.Max(labelSize.Width, retV.Width), Math.Max(labelSize.Height, retV.Height));
			return retV;
		}
		private LabelCollection CreateLabels()
		{
			LabelCollection retV = new LabelCollection(Ambient);
			retV.UseData = true;
			return retV;
		}
		/// <summary>
		/// Snaps minView down and maxView up to whole multiples of minorStep, counted from minValidated,
		/// so the view starts and ends on a step. On a log axis it snaps to whole exponents and
		/// clamps to the data range. It does nothing when minorStep is zero.
		/// </summary>
		private void AdjustScaleRange()
		{
			double step;
			// The absolute value lets a negative minor step snap the same way.
			step = Math.Abs(minorStep);
			if (step == 0d)
				return;
			if (logBase != 0d)
			{
				// Log view values are in scale units (exponents), so they snap to whole exponents
				// and are clamped to the scaled data range.
				minView = Math.Max(ToScaleValue(minValidated), Math.Floor(minView));
				maxView = Math.Min(ToScaleValue(maxValidated), Math.Ceiling(maxView));
			}
			else if (minValidated < maxValidated)
			{
				// Example: minValidated 0, step 5, view 7..18 becomes 5..20.
				minView = minValidated + GeometryMath.FloorTolerant((minView - minValidated) / step) * step;
				maxView = minValidated + GeometryMath.CeilingTolerant((maxView - minValidated) / step) * step;
			}
			else
			{
				// Reversed range: ceiling and floor swap, e.g. minValidated 100, step 5, minView
				// 93 gives 100 + ceil(-1.4) * 5 = 95.
				minView = minValidated + GeometryMath.CeilingTolerant((minView - minValidated) / step) * step;
				maxView = minValidated + GeometryMath.FloorTolerant((maxView - minValidated) / step) * step;
			}
		}
		#endregion
		#region methods
		void IScrollBarContainer.UpdateScrollPosition(EmbeddedScrollBar scrollBar)
		{
			// ScrollPosition is set before the chart is told, so handlers of the user-scroll event
			// see the new position.
			ScrollPosition = scrollBar.Position;
			((Chart)Ambient).OnUserScroll(new AxisEventArgs(this));
		}
		void IUIObjPaint.GetPaintLocation(out object paintWindow, out Rectangle area)
		{
			paintWindow = ((IContainerX)Ambient).Window;
			area = paintRect;
		}
		HitType IHitTestElement.HitType 
		{
			// Hovering marks the scroll bar part as hit rather than the axis itself.
			get { return isHovered ? HitType.AxisScrollbar : HitType.Axis; }
		}
		object IHitTestElement.ContextData
		{
			get { return dataPosition; }
		}
		/// <summary>
		/// Brings the checked and enabled states of the axis commands in line with the current
		/// properties before the context menu opens. Title editing is disabled for rich-text
		/// titles.
		/// </summary>
		int IUIObject.GetCommandMenu()
		{
			int index;
			bool enabled, showCompactMenu;
			ICommand command = Ambient.GetCommand(CommandId.AxisGrid);
			command.Checked = Grids.Major.Visible;
			command = Ambient.GetCommand(CommandId.Axis2Levels);
			command.Checked = HasStyle(AxisStyles.Show2Levels);
			command = Ambient.GetCommand(CommandId.AxisVertical);
			command.Checked = this.labelAngle == 90;
			command = Ambient.GetCommand(CommandId.AxisInterlaced);
			command.Checked = Grids.Interlaced;
			command = Ambient.GetCommand(CommandId.EditTitle);
			enabled = this.title != null ? !this.title.RichText : true;
			command.Enabled = enabled;
			command = Ambient.GetCommand(CommandId.ContextMenuAxis);
			index = command.SubCommands.IndexOf(CompactMenuId);
			showCompactMenu = IsCategoryAxis() ? labelsFormat.IsDate : false;
			// The compact item is inserted two places before the end only for date category axes
			// and removed otherwise; IgnoreDirty is raised during this edit and then restored.
			bool oldDirty = command.Commands.IgnoreDirty;
			command.Commands.IgnoreDirty = true;
			if (index < 0)
			{
				if (showCompactMenu)
					command.SubCommands.Insert(command.SubCommands.Count - 2, CompactMenuId);
			}
			else if (!showCompactMenu)
			{
				command.SubCommands.RemoveAt(index);
			}
			command.Commands.IgnoreDirty = oldDirty;
			return 35;
		}

		void IUIObject.OnCommandEvent(object csender, CommandsEventArgs e, ref bool cancel)
		{
			switch ((CommandId)e.nID)
			{
			case CommandId.CompactDay:
			case CommandId.CompactMonth:
			case CommandId.CompactQuarter:
			case CommandId.CompactYear:
				// For any other axis e.bContinue is left as it was.
				if (IsCategoryAxis() && labelsFormat.IsDate)
					e.bContinue = true;
				break;
			case CommandId.Font:
				Font = ChartUtil.EditFont (Font, ref cancel);
				break;
			case CommandId.Options:
				cancel = false;
				this.Ambient.ShowPropertiesDialog(this, 2);
				break;
			case CommandId.AxisShowLabels:
				// XOR toggles the HideText flag and keeps the other style bits.
				Style = Style ^ AxisStyles.HideText; 
				break;
			case CommandId.EditTitle:
				cancel = false;
				Title.BeginEdit();
				break; 
			case CommandId.AxisVisible:
				Visible = !Visible;
				break;
			case CommandId.Axis2Levels:
				Staggered = !Staggered;
				break;
			case CommandId.AxisVertical:
				// Any angle other than 0, such as 45, becomes 0; only 0 becomes 90.
				short newAngle = LabelAngle == 0 ? (short)90 : (short)0;
				LabelAngle = newAngle;
				break;
			case CommandId.AxisInterlaced:
				this.Grids.Interlaced = !this.Grids.Interlaced;
				break;
			default:
				base.OnCommandEvent(csender, e);
				break;
			}
		}
		/// <summary>
		/// Info gives the custom label under the hovered position, otherwise the title text,
		/// otherwise a table string. Description gives "X,axisIndex" or "Y,paneIndex,axisIndex";
		/// other parts give null.
		/// </summary>
		string IUIObject.GetString (UIString part)
		{
			AxisY axisY;
			switch (part)
			{
			case UIString.Info:
				if (!double.IsNaN(this.dataPosition) && this.HasLegends)
				{
					// Rounds the position to the nearest label slot, e.g. with minValidated 0 and
					// spacing 1, a position of 2.6 gives label 3.
					double d = (this.dataPosition - this.minValidated) / this.labelValue;
					int i = (int)GeometryMath.FloorTolerant(d + 0.5);
					return this.customLabels[i];
				}
				if (this.title != null)
					return this.title.Text;
				string text;
				if (this.isPrimary)
				{
					text = "YAxis";
				}
				else
				{
					text = "XAxis";
				}
				return Ambient.GetStringFromTable(text);
			case UIString.Description:
				axisY = this as AxisY;
				if (axisY == null)
				{
					return string.Format(CultureInfo.InvariantCulture, "{0},{1}", 'X', this.axisIndex);
				}
				return string.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", 'Y', axisY.Pane.Index, this.axisIndex);
			default:
				return null;
			}
		}
		bool IUIObject.MouseTrack(int mx, int my)
		{
			// Tracking is offered only while the scroll bar is hovered.
			return isHovered;
		}
		UITrackDirection IUIObjectTrack.BeginMouseTrack(int mx, int my)
		{
			return this.embeddedScrollBar.BeginTrack(mx, my);
		}
		void IUIObjectTrack.MouseTracking(int mx, int my)
		{
			this.embeddedScrollBar.Track(mx, my);
		}
		void IUIObjectTrack.EndMouseTrack(int mx, int my)
		{
			this.embeddedScrollBar.EndTrack();
			// Clearing the hover ends scroll-bar mode, so highlighting works again.
			isHovered = false;
		}
		bool IHighlightObject.IsHighlight(Chart chart, object customContext, HighlightEventArgs e)
		{
			// No highlight while the scroll bar is hovered.
			if (isHovered)
				return false;
			// A pressed button highlights the whole axis at once, without needing a position.
			if (e.MouseButton != 0)
			{
				e.Resolver = new AxisResolver(this);
				e.Mode |= HighlightModes.Immediate;
				return true;
			}
			if (customContext == null)
				return false;
			double position = (double)customContext;
			// On point axes the position becomes a zero-based point index, e.g. 3.2 gives
			// ceil(3.2) - 1 = 3. Connected galleries shift it by half a unit and allow one point
			// fewer, so 2.7 gives 2.
			if (IsPointAxis(Ambient.ScaleInfo.m_bUseXData))
			{
				IGalleryType galleryType = chart.GalleryAttributes as IGalleryType;
				double min, max;
				GetDataRange(out min, out max, true);
				int count = (int)max;
				if ((galleryType.GetProperties(0) & GalleryProp.Connected) != 0)
				{
					position -= 0.5;
					count--;
				}
				int point = (int)GeometryMath.CeilingTolerant(position) - 1;
				if (point < 0 || point >= count)
					return false;
				e.Resolver = new SeriesPointResolver(chart, -1, point, (Pane)null, true, true);
			}
			else
			{
				// Otherwise the value under the mouse is resolved, matching data values when the
				// HighlightValues style is set.
				HighlightCondition condition = (axisStyles & AxisStyles.HighlightValues) != 0 ? HighlightCondition.Values : HighlightCondition.Default;
				e.Resolver = new AxisValueResolver(chart, this, position, condition, true);
			}
			e.Mode |= HighlightModes.Immediate;
			return true;
		}
		#endregion
	}
	#endregion
}
