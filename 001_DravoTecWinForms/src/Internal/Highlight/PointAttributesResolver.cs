/*
 * Highlights every data point whose PointAttributes equal the target instance by ==. Whole-series
 * items are never highlighted and point-only items stay normal. Series-point items look up their
 * attributes through chart.Points.GetAttributes, and attributes items are compared directly.
 */
using System.Drawing;
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public sealed class PointAttributesResolver : IHighlightResolver
	{
		#region IHighlightResolver Members
		HighlightState IHighlightResolver.GetState( HighlightType itemType, object item )
		{
			switch ( itemType )
			{
				case HighlightType.Series:
					return HighlightState.Never;
				
				case HighlightType.Point:
					return HighlightState.Normal;
			
				case HighlightType.SeriesPoint:
				{
					SeriesPointInfo seriesPointInfo = (SeriesPointInfo)item;
					// A negative series or point index returns Normal before any lookup, so
					// GetAttributes is only reached with indexes of 0 and up.
					return seriesPointInfo.Series < 0 ? HighlightState.Normal : ( ( seriesPointInfo.Point < 0 ) ? HighlightState.Normal : ( ( this.attributes == this.chart.Points.GetAttributes( seriesPointInfo.Series, seriesPointInfo.Point ) ) ? HighlightState.Highlighted : HighlightState.Dimmed ) );
				}
			}
			
			// This is reached for types the switch doesn't handle: an attributes object passed
			// directly is highlighted only if it is the target.
			if ( itemType == HighlightType.Attributes )
			{
				PointAttributes attributes = (PointAttributes)item;
				return ( this.attributes == attributes ) ? HighlightState.Highlighted : HighlightState.Dimmed;
			}
			return HighlightState.Normal;
		}

		Highlightable IHighlightResolver.CanHighlight( HighlightType itemType, object item )
		{
			if ( itemType != HighlightType.SeriesPoint )
			{
				if ( itemType != HighlightType.Attributes )
				{
					return Highlightable.No;
				}
				return Highlightable.Yes;
			}
			else
			{
				// Series-point items answer Yes combined with Unknown, attributes items plain Yes,
				// and all other types No.
				return Highlightable.Yes | Highlightable.Unknown;
			}
		}

		
		bool IHighlightResolver.OnKey( bool down, KeyEventArgs e )
		{
			return false;
		}

		HighlightingEventArgs IHighlightResolver.GetHighlightingEventArgs()
		{
			return new HighlightingEventArgs( this.attributes );
		}

		#endregion
		public PointAttributesResolver( Chart chart, PointAttributes attributes )
		{
			this.chart = chart;
			this.attributes = attributes;
		}

		public override bool Equals( object obj )
		{
			PointAttributesResolver pointAttributesResolver = obj as PointAttributesResolver;
			return pointAttributesResolver != null && this.attributes == pointAttributesResolver.attributes;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		
		private PointAttributes attributes;
		
		private Chart chart;
	}
}
