/*
 * Highlights a series, a point index, or one point of a series, depending on which of the series
 * and point arguments are -1. The series is expanded to a half-open display range [firstSeries,
 * seriesEnd) for ResolveSeries. ResolvePoint matches points, widened by one neighbour for
 * connected markers. An optional pane limits dimming to that pane, and ForcePoint items use
 * realPoint instead of point.
 */
using System.Drawing;
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public sealed class SeriesPointResolver : IHighlightResolver
	{
		#region IHighlightResolver Members
		HighlightState IHighlightResolver.GetState( HighlightType itemType, object item )
		{
			bool matched = false;
			SeriesPointInfo seriesPointInfo = null;
			int point = this.point;
			// Only these three types carry a SeriesPointInfo. For them a ForcePoint item swaps in
			// realPoint, which the six-argument constructor sets equal to point.
			if ( itemType == HighlightType.Series || itemType == HighlightType.Point || itemType == HighlightType.SeriesPoint )
			{
				seriesPointInfo = item as SeriesPointInfo;
				if ( seriesPointInfo.ForcePoint )
				{
					point = this.realPoint;
				}
			}
			switch ( itemType )
			{
				case HighlightType.Series:
				{
					if ( point != -1 )
					{
						return HighlightState.Normal;
					}
					matched = this.ResolveSeries( seriesPointInfo );
					if ( matched )
					{
						return HighlightState.Highlighted;
					}
					// An unmatched series is dimmed only when there is no pane limit or the series
					// lies in that pane; series in other panes stay normal.
					if ( this.pane == null || this.chart == null || this.pane == this.chart.Series[seriesPointInfo.Series].Pane )
					{
						return HighlightState.Dimmed;
					}
					return HighlightState.Normal;
				}
				case HighlightType.Point:
				{
					// Point items are resolved only when no series is targeted.
					if ( this.firstSeries != -1 )
					{
						return HighlightState.Normal;
					}
					matched = this.ResolvePoint( seriesPointInfo );
					return matched ? HighlightState.Highlighted : HighlightState.Dimmed;
				}
				case HighlightType.SeriesPoint:
				{
					// When both criteria are set, both must hold, and an unset one (-1) counts as
					// matched, so a series target with point -1 highlights every point in its
					// range.
					matched = true;
					if ( this.firstSeries != -1 )
					{
						matched &= this.ResolveSeries( seriesPointInfo );
					}
					else if ( this.pane != null && this.chart.Series[seriesPointInfo.Series].Pane != this.pane )
					{
						return HighlightState.Normal;
					}
					if ( point != -1 )
					{
						matched &= this.ResolvePoint( seriesPointInfo );
					}
					return matched ? HighlightState.Highlighted : HighlightState.Dimmed;
				}
				case HighlightType.Axis:
				case HighlightType.AxisValue:
				{
					// Axes are dimmed only in pure series mode. The series' own X and Y axes stay
					// normal, and so do axes outside the pane.
					if ( point != -1 || this.firstSeries == -1 )
					{
						return HighlightState.Normal;
					}
					AxisValue axisValue = (AxisValue)item;
					if ( this.axisY == axisValue.Axis || this.axisX == axisValue.Axis )
					{
						return HighlightState.Normal;
					}
					if ( this.pane == null || this.pane == axisValue.Axis.GetPane() )
					{
						return HighlightState.Dimmed;
					}
					return HighlightState.Normal;
				}
				case HighlightType.AxisSection:
				{
					AxisSection section = ( (AxisSectionTest)item ).Section;
					// A section tied to a series index of 0 or more is highlighted only when it
					// equals firstSeries. A value of -3 stays normal, and other negative values
					// are dimmed.
					if ( section.Series >= 0 )
					{
						return ( section.Series == this.firstSeries ) ? HighlightState.Highlighted : HighlightState.Dimmed;
					}
					if ( section.Series == -3 )
					{
						return HighlightState.Normal;
					}
					return HighlightState.Dimmed;
				}
				case HighlightType.AxisSectionText:
					return HighlightState.Normal;
			
				case HighlightType.Attributes:
					return HighlightState.Normal;
			
				case HighlightType.CustomGridLine:
				{
					CustomGridLine customGridLine = (CustomGridLine)item;
					// Unlike sections, any value but -3 is compared directly, so with firstSeries
					// -1 a grid line whose series is -1 is highlighted.
					if ( customGridLine.Highlight.Series == -3 )
					{
						return HighlightState.Normal;
					}
					if ( customGridLine.Highlight.Series == this.firstSeries )
					{
						return HighlightState.Highlighted;
					}
					return HighlightState.Dimmed;
				}
			}
			return HighlightState.Normal;
		}

		Highlightable IHighlightResolver.CanHighlight( HighlightType itemType, object item )
		{
			SeriesPointInfo seriesPointInfo = null;
			int point = this.point;
			if ( itemType == HighlightType.Series || itemType == HighlightType.Point || itemType == HighlightType.SeriesPoint )
			{
				seriesPointInfo = item as SeriesPointInfo;
				if ( seriesPointInfo.ForcePoint )
				{
					point = this.realPoint;
				}
			}
			// This mirrors GetState's three modes; on Yes it writes the target series and/or point
			// into the caller's SeriesPointInfo.
			switch ( itemType )
			{
				case HighlightType.Series:
					if ( this.firstSeries == -1 || point != -1 )
					{
						return Highlightable.No;
					}
					seriesPointInfo.Series = this.firstSeries;
					return Highlightable.Yes;
				
				case HighlightType.Point:
					if ( point == -1 || this.firstSeries != -1 )
					{
						return Highlightable.No;
					}
					seriesPointInfo.Point = point;
					return Highlightable.Yes;
				
				case HighlightType.SeriesPoint:
					if ( point == -1 || this.firstSeries == -1 )
					{
						return Highlightable.No;
					}
					seriesPointInfo.Point = point;
					seriesPointInfo.Series = this.firstSeries;
					return Highlightable.Yes;
				
				case HighlightType.Axis:
					if ( point != -1 || this.firstSeries == -1 )
					{
						return Highlightable.No;
					}
					return Highlightable.Yes | Highlightable.Unknown;
			}
			return Highlightable.No;
		}

		
		bool IHighlightResolver.OnKey( bool down, KeyEventArgs e )
		{
			return false;
		}

		HighlightingEventArgs IHighlightResolver.GetHighlightingEventArgs()
		{
			return new HighlightingEventArgs( new PointHitElement( this.chart, this.firstSeries, this.point, !this.inBetween, this.connectedMarkers ) );
		}

		#endregion
		public SeriesPointResolver( Chart chart, int series, int point, Pane pane, bool inBetween, bool connectedMarkers, int realPoint )
		{
			this.chart = chart;
			this.point = point;
			if ( series == -1 )
			{
				this.firstSeries = -1;
			}
			else
			{
				int first;
				int count;
				// Yields a first display index and a count, e.g. first 3 and count 2 give the
				// series 3 and 4, with seriesEnd 5 exclusive.
				chart.GetSeriesDisplayIndexes( series, out first, out count );
				this.firstSeries = first;
				this.seriesEnd = first + count;
			}
			// Axes are recorded only for pure series mode, the only case in which GetState reads
			// them.
			if ( chart != null && series != -1 && point == -1 )
			{
				SeriesAttributes seriesAttributes = chart.Series[series];
				this.axisY = seriesAttributes.AxisY;
				this.axisX = seriesAttributes.AxisX;
			}
			this.pane = pane;
			this.inBetween = inBetween;
			this.connectedMarkers = connectedMarkers;
			this.realPoint = realPoint;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		public SeriesPointResolver( Chart chart, int series, int point, Pane pane, bool inBetween, bool connectedMarkers )
			: this( chart, series, point, pane, inBetween, connectedMarkers, point )
		{
		}

		public SeriesPointResolver( Chart chart, int series, int point )
			: this( chart, series, point, null, false, false )
		{
		}

		/// <summary>
		/// Only firstSeries, point and inBetween take part in equality; pane, connectedMarkers and
		/// realPoint do not.
		/// </summary>
		public override bool Equals( object obj )
		{
			SeriesPointResolver seriesPointResolver = obj as SeriesPointResolver;
			return seriesPointResolver != null && this.firstSeries == seriesPointResolver.firstSeries && this.point == seriesPointResolver.point && this.inBetween == seriesPointResolver.inBetween;
		}

		private bool ResolvePoint( SeriesPointInfo info )
		{
			int point = info.Point;
			// A point of -2 on the item matches any target, as -2 does for series in
			// ResolveSeries.
			if ( point == -2 )
			{
				return true;
			}
			int target = info.ForcePoint ? this.realPoint : this.point;
			if ( !this.connectedMarkers || !info.ConnectedMarkers )
			{
				return point == target;
			}
			if ( this.inBetween )
			{
				if ( info.InBetween )
				{
					return point == target;
				}
				// When the resolver is in-between and the item is not, the item matches the target
				// and the point above it, e.g. target 4 matches 4 and 5.
				return point == target || point - 1 == target;
			}
			if ( !info.InBetween )
			{
				return point == target;
			}
			// Mirrored case: an in-between element matches the target and the one below it, e.g.
			// target 4 matches 3 and 4.
			return point == target || point == target - 1;
		}

		private bool ResolveSeries( SeriesPointInfo info )
		{
			if ( info.Series == -2 )
			{
				return true;
			}
			int series = info.Series;
			// With firstSeries -1, seriesEnd stays 0, so only index -1 falls in the range.
			return series >= this.firstSeries && series < this.seriesEnd;
		}

		
		/// <summary>
		/// First display index of the target series, or -1 when no series is targeted.
		/// </summary>
		private int firstSeries;
		
		private int point;
		
		private int seriesEnd;
		
		private Pane pane;
		
		private Chart chart;
		
		private Axis axisX;
		
		private Axis axisY;
		
		private bool inBetween;
		
		private bool connectedMarkers;
		
		/// <summary>
		/// Point index used in place of point for items with ForcePoint set.
		/// </summary>
		private int realPoint;
	}
}
