/*
 * Mutable descriptor of a chart element, passed as the item for series, point and series-point
 * checks. It holds the series and point indexes plus flags that ResolvePoint uses to widen
 * matching and that make realPoint replace point. CanHighlight writes target indexes back into it.
 */
using System.Drawing;
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public sealed class SeriesPointInfo
	{
		public int Series
		{
			get
			{
				return this.series;
			}
			set
			{
				this.series = value;
			}
		}

		public int Point
		{
			get
			{
				return this.point;
			}
			set
			{
				this.point = value;
			}
		}

		public bool InBetween
		{
			get
			{
				return this.inBetween;
			}
			set
			{
				this.inBetween = value;
			}
		}

		public bool ConnectedMarkers
		{
			get
			{
				return this.connectedMarkers;
			}
			set
			{
				this.connectedMarkers = value;
			}
		}

		public bool ForcePoint
		{
			get
			{
				return this.forcePoint;
			}
			set
			{
				this.forcePoint = value;
			}
		}
		
		
		private int series;
		
		private int point;
		
		private bool inBetween;
		
		private bool connectedMarkers;
		
		private bool forcePoint;
	}
}
