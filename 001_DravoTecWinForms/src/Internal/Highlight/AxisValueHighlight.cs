/*
 * Works out how chart elements are drawn while an axis value or custom grid line is highlighted.
 * AxisValueResolver holds an axis, a value and a comparison condition, and reads the Shift key
 * state when it is built. CanHighlight says which element kinds take part, and for axis items it
 * also writes this axis and value into the item. GetState then returns Highlighted, Dimmed or
 * Normal for each element, comparing series data with the value. OnKey flips the comparison when
 * Shift changes. CustomGridLineResolver reuses this for one grid line and takes its series filter
 * from that line.
 */
namespace DravoTec.WinForms.Internal.Highlight
{
	using System;
	using DravoTec.WinForms.Adornments;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Windows.Forms;

	/// <exclude/>	
	public class HighlightEventArgs : EventArgs
	{
		private HighlightModes		mode;
		private IHighlightResolver	resolver;
		private	MouseButtons		mouseButton;

		public HighlightEventArgs ()
		{
		}

		public HighlightEventArgs (HighlightModes mode)
		{
			this.mode = mode;
		}

		public HighlightModes Mode
		{
			get { return mode; }
			set { mode = value; }
		}

		public IHighlightResolver Resolver
		{
			get { return resolver; }
			set { resolver = value; }
		}

		public MouseButtons MouseButton
		{
			get {return this.mouseButton;}
			set {this.mouseButton = value;}
		}
	}

	/// <exclude/>	
	public class AxisValueResolver : IHighlightResolver
	{
		private Axis			axis;
		private double			value;
		private Chart			chart;
		protected bool			shiftDown;
		private HighlightCondition	valuesTest;
		private Pane			mainPane;
		private bool			showAxisValue;
	

		public AxisValueResolver (Chart chart, Axis axis, double value, HighlightCondition valuesTest, bool showAxisValue)
		{
			this.chart	= chart;
			this.axis	= axis;
			this.value	= value;
			this.valuesTest	= valuesTest;
			this.showAxisValue = showAxisValue;

			// Reading Shift here lets a key already held reverse the condition from the first
			// query; OnKey keeps it current afterwards.
			this.shiftDown = (Control.ModifierKeys & Keys.Shift) != 0;
			// Series that sit in a different pane from this axis are left Normal by GetState.
			this.mainPane = axis.Pane;
		}

		public override bool Equals(object obj)
		{
			AxisValueResolver r = obj as AxisValueResolver;
			if (r == null)
				return false;

			// Equality uses only axis, value and Shift state, so two resolvers that differ only in
			// Shift state are unequal.
			return axis == r.axis
				&& (value == r.value)
				&& (this.shiftDown == r.shiftDown);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// Only LessThan and GreaterThan swap; every other condition, None included, comes back
		/// unchanged, which OnKey relies on.
		/// </summary>
		private static HighlightCondition ReverseCondition (HighlightCondition condition)
		{
			switch (condition)
			{
				case HighlightCondition.LessThan:
					return HighlightCondition.GreaterThan;

				case HighlightCondition.GreaterThan:
					return HighlightCondition.LessThan;
			}

			return condition;
		}

		protected virtual HighlightState CheckDataValue (double value)
		{
			HighlightCondition test = this.valuesTest;
			if (shiftDown)
				test = ReverseCondition (test);

			// With a value of 10 under GreaterThan, 8 is Dimmed and 10 and 12 are Highlighted;
			// under LessThan, 12 is Dimmed. A value equal to this.value is Highlighted under both.
			if (test == HighlightCondition.GreaterThan)
				return (value < this.value) ? HighlightState.Dimmed : HighlightState.Highlighted;

			return (value > this.value) ? HighlightState.Dimmed : HighlightState.Highlighted;
		}

		public virtual HighlightState GetState (HighlightType itemType, object item)
		{
			switch (itemType)
			{
				case HighlightType.None:
					break;

				case HighlightType.Series:
				case HighlightType.SeriesPoint:
				{
					SeriesPointInfo	info = (SeriesPointInfo) item;
					int series = info.Series;
					if (series < 0)
						return HighlightState.Normal;

					// Series is -1 here, so no series is filtered out; a derived class can fix one
					// series and dim the rest.
					if ((Series >= 0) && (series != Series))
						return HighlightState.Dimmed;

					SeriesAttributes	attributes = chart.Series[info.Series];
					if ((this.mainPane != null) && (this.mainPane != attributes.Pane))
						return HighlightState.Normal;

					Axis		seriesAxis;
					IDataArray	data;
					// Picks the series' axis and the data array (X or Y) matching this axis'
					// orientation.
					if (this.axis.IsY ())
					{
						seriesAxis = attributes.AxisY;
						data = chart.Data.Y;
					}
					else
					{
						seriesAxis = attributes.AxisX;
						data = chart.Data.X;
					}

					if (seriesAxis != this.axis)
						return HighlightState.Dimmed;

					// With no data, no condition, or a whole-series item, there is no value test,
					// so a series that passed the axis checks stays Normal.
					if (!data.HasData
						|| (this.valuesTest == HighlightCondition.None)
						|| (itemType != HighlightType.SeriesPoint))
						return HighlightState.Normal;

					int	point = info.Point;
					// A negative point index is Highlighted without any value test.
					if (point < 0)
						return HighlightState.Highlighted;

					HighlightState	rc = CheckDataValue (data[series, point]);
					// A segment between connected markers must pass at both ends: if point 3
					// passes and point 4 fails, the segment is Dimmed. The last point has no next
					// point and keeps its own result.
					if (info.InBetween && info.ConnectedMarkers && (rc == HighlightState.Highlighted))
					{
						int next = point + 1;
						if (next < chart.Data.Points)
							rc = CheckDataValue (data[series, next]);
					}
					return rc;
				}

				case HighlightType.Axis:
				case HighlightType.AxisValue:
				{
					AxisValue	otherValue = (AxisValue) item;
					Axis	otherAxis = otherValue.Axis;
					// A different axis with the same orientation in the same pane is Dimmed; any
					// other axis is Normal.
					if (this.axis != otherAxis)
					{
						if ((this.axis.IsY () == otherAxis.IsY ())
							&& (this.axis.Pane == otherAxis.Pane))
							return HighlightState.Dimmed;
						return HighlightState.Normal;
					}
					// The axis itself is always Highlighted. A value label on it is Highlighted
					// only when labels are shown and its value is exactly equal.
					if (itemType != HighlightType.AxisValue)
						return HighlightState.Highlighted;
					if (!this.showAxisValue)
						return HighlightState.Normal;
					if (this.value != otherValue.Value)
						return HighlightState.Dimmed;
					return HighlightState.Highlighted;
				}

				case HighlightType.AxisSection:
					if (this.showAxisValue)
						return HighlightState.Dimmed;
					break;

				case HighlightType.AxisSectionText:
				{
					AxisSectionTest	otherValue = (AxisSectionTest)item;

					if (this.axis == otherValue.Axis)
						return HighlightState.Normal;
					return HighlightState.Dimmed;
				}

				case HighlightType.CustomGridLine:
				{
					CustomGridLine g = (CustomGridLine) item;
					if (g.Axis.Pane == this.axis.Pane)
						return HighlightState.Dimmed;
					break;
				}

				case HighlightType.Attributes:
				case HighlightType.Point:
					break;
			}
			return HighlightState.Normal;
		}

		protected virtual int Series
		{
			get {return -1;}
		}

		/// <summary>
		/// A Series item is highlightable only when there is no condition or a series is fixed; a
		/// SeriesPoint item needs a condition.
		/// </summary>
		public Highlightable CanHighlight (HighlightType itemType, object item)
		{
			switch (itemType)
			{
				case HighlightType.Series:
					if ((this.valuesTest == HighlightCondition.None) || (Series >= 0))
						return Highlightable.Yes | Highlightable.Unknown;
					break;

				case HighlightType.SeriesPoint:
					if (this.valuesTest != HighlightCondition.None)
						return Highlightable.Yes | Highlightable.Unknown;

					return Highlightable.No;

				case HighlightType.Axis:
				case HighlightType.AxisValue:
					if ((itemType == HighlightType.Axis) || this.showAxisValue)
					{
						AxisValue	value = (AxisValue) item;

						// This fills the caller's item with this axis and value.
						value.Axis	= axis;
						value.Value	= this.value;
						return Highlightable.Yes;
					}
					break;

				case HighlightType.AxisSection:
				case HighlightType.AxisSectionText:
				case HighlightType.Attributes:
				case HighlightType.CustomGridLine:
				case HighlightType.Point:
					break;
			}
			return Highlightable.No;
		}

		bool IHighlightResolver.OnKey (bool down, KeyEventArgs args)
		{
			// Reports no change when Shift is unchanged or when reversing leaves the condition the
			// same, so no redraw is signalled.
			if ((args.Shift == this.shiftDown) || (this.valuesTest == ReverseCondition (valuesTest)))
				return false;
			shiftDown = args.Shift;
			return true;

		}

		HighlightingEventArgs IHighlightResolver.GetHighlightingEventArgs ()
		{
			return new HighlightingEventArgs ((IHitTestElement)axis);
		}
	}

	/// <exclude/>	
	public sealed class CustomGridLineResolver : AxisValueResolver, IHighlightResolver
	{
		private CustomGridLine		gridLine;

		public CustomGridLineResolver (Chart chart, CustomGridLine gridLine) :
			base (chart, gridLine.Axis, gridLine.Value, gridLine.Highlight.Condition, false)
		{
			this.gridLine = gridLine;
		}

		HighlightState IHighlightResolver.GetState (HighlightType itemType, object item)
		{
			if (itemType == HighlightType.CustomGridLine)
			{
				// Reference comparison: only this exact grid line instance is Highlighted; every
				// other custom grid line is Dimmed.
				if (item == (object)this.gridLine)
					return HighlightState.Highlighted;

				return HighlightState.Dimmed;
			}
			
			return base.GetState (itemType, item);
		}

		HighlightingEventArgs IHighlightResolver.GetHighlightingEventArgs ()
		{
			return new HighlightingEventArgs ((IHitTestElement)gridLine);
		}

		protected override int Series
		{
			// The series filter comes from the grid line's highlight settings; a value of 0 or
			// more dims all other series.
			get { return gridLine.Highlight.Series; }
		}
	}
}
