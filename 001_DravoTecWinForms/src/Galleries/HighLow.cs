/*
 * Draws high-low, high-low-close, open-high-low-close and candlestick marks by treating each group
 * of three or four consecutive series as one mark per point. GetAttr with DynamicSeries anchors a
 * group on its first series, records its base index and whether the point rises (third series at
 * or above the second), and picks which series the current pass stands for. Paint reads those same
 * fields, turns the current series into a bar index, and draws a segment from the previous series'
 * pixel top to this one, keeping the top for the next pass. The two share f_iSeriesLast,
 * f_bUpward, f_bPastOverlap and the previous-top fields, so DynamicSeries runs before Paint for
 * each series. RandomGalleryDesign fills design-time sample values in the slots Paint reads.
 */
using System;
using System.ComponentModel;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Galleries
{
	/// <summary>
	///  High-Low-(Opening-Closing)
	/// </summary>
	public sealed class HighLow : IGalleryType, IPersistable
	{
		/// <summary>
		/// Set by Reset and when the group's last series is passed, so the next DynamicSeries
		/// request re-anchors the group on the current series.
		/// </summary>
		private bool			f_bResetSeries=true;
		/// <summary>
		/// First and last series of the current group; the end lies count-1 below the start when
		/// series run in descending order.
		/// </summary>
		private int				f_iStartSeries, f_iEndSeries;
		private bool			f_bPrevClipped;
		/// <summary>
		/// Pixel top of the previous series in the group, the other end of each segment Paint
		/// draws; f_bPrevClipped tells whether that value was clamped to the Y range.
		/// </summary>
		private int				f_iPrevTop;
		/// <summary>
		/// Lowest series index of the group, the base for all Y offsets.
		/// </summary>
		private int				f_iSeriesLast;
		private bool			f_bUpward;
		/// <summary>
		/// When set, the group does not fit as a full set of series, and Paint draws nothing and
		/// steps one series.
		/// </summary>
		private bool			f_bPastOverlap;
		private bool			f_bHighLowClose4Series=false;
		private string			f_name=null;

		public HighLow()
		{
		}

		#region IPersistable Members

		void IPersistable.Serialize( bool save, IPersistBase persist ) {
			// The same call both saves and loads the flag through the ref, with false as the
			// default.
			persist.Serialize( "HiLowClose4Series", ref f_bHighLowClose4Series, false );
		}


		#endregion

		#region IGalleryType Members

		void IGalleryType.Reset() {
			f_bResetSeries=true;
		}

		int IGalleryType.GetNumSeries( int gallery ) {
			return GetNumSeries( gallery );
		}
		GalleryProp IGalleryType.GetProperties( int gallery ) {
			GalleryProp prop = GalleryProp.Axis;
			prop|=GalleryProp.Horz|GalleryProp.SideBySide|GalleryProp.Cylinder;
			return prop;
		}

		object IGalleryType.GetAttr( int gallery,GalleryAttribute attr,object data,PaintMarkBase p ) 
		{
			switch(attr) 
			{	
				case GalleryAttribute.Highlight:
					return Chart.GetPointAttributes( Gallery.Bar, data );
				case GalleryAttribute.DynamicSeries:
				{
					bool bDesc = p.m_firstSeries>p.m_lastSeries;
					int iCount = this.GetNumSeries((int) p.m_attributesThis.gallery);
					if(f_bResetSeries || p.m_bFirst) {
						f_iStartSeries=p.m_currentSeries;
						// Example: start 5 and count 4 give end 2 and base 2 when descending, end
						// 8 and base 5 when ascending.
						f_iEndSeries = bDesc ? f_iStartSeries-(iCount-1) : f_iStartSeries+(iCount-1);
						f_bResetSeries=false;
						f_iSeriesLast=System.Math.Min( f_iStartSeries, f_iEndSeries );
						f_bUpward=true;
						f_bPastOverlap=false;
					}
					else if(p.m_currentSeries==f_iEndSeries
						&& (p.m_currentPoint==p.m_lastPoint || !p.IsFlag( AttributesFlags.Cluster )))
						f_bResetSeries=true;

					// High-low-close keeps the base series for every pass, clamped to the last
					// series.
					if(gallery==(int) Gallery.HighLowClose)
						return System.Math.Min(f_iSeriesLast, p.m_scaleInfo.m_seriesCount-1);

					IDataArray Y=p.m_scaleInfo.m_data.Y;
					// Multi-gallery charts only need the group to fit in the remaining series;
					// otherwise the base must also be a multiple of the group size, so with 4 per
					// group a base of 2 counts as overlap.
					if(p.IsMulti( MultiFlag.Gallery ))
						f_bPastOverlap=f_iSeriesLast+iCount>p.m_scaleInfo.m_seriesCount;
					else
						f_bPastOverlap=f_iSeriesLast+iCount>p.m_scaleInfo.m_seriesCount || f_iSeriesLast%iCount!=0;

					// On overlap the group is dropped and re-anchored; otherwise upward means the
					// third series of the group is at or above the second at this point.
					if(f_bPastOverlap)
						f_bResetSeries=true;
					else
						f_bUpward=Y[2+f_iSeriesLast,p.m_currentPoint]>=Y[1+f_iSeriesLast,p.m_currentPoint];

					int iOffset = f_iSeriesLast;
					// The series in the middle slot (base+2 ascending, base+1 descending) stands
					// for one of the two middle series by direction; example: base 0, ascending,
					// current 2 and upward returns 1.
					if( bDesc ? p.m_currentSeries==f_iSeriesLast+1 : p.m_currentSeries==f_iSeriesLast+2 )
						iOffset = f_bUpward ? f_iSeriesLast+1 : f_iSeriesLast+2;
					return System.Math.Min(iOffset, p.m_scaleInfo.m_seriesCount-1);
				}
				case GalleryAttribute.DesignObject:
					// Gets the gallery and the four-series flag so sample data lands in the same
					// slots Paint reads.
					return new RandomGalleryDesign(gallery,f_bHighLowClose4Series);
				case GalleryAttribute.DesignString:
				{
					// Non-string data leaves the name null, and ToString falls back to its
					// default.
					this.f_name=data as string;
					return null;
				}
			}
			return null;
		}

		void IGalleryType.Paint( int gallery,PaintMarkBase p,out int seriesStep, out int pointStep ) {
			// A group rejected by DynamicSeries draws nothing and counts as a one-series cluster.
			if( f_bPastOverlap ) {
				p.m_nThisCluster=1;
				seriesStep=1; pointStep=0;
				return;
			}
			IDataArray Y=p.m_scaleInfo.m_data.Y;
			int zOffset=0;
			int zDepth=p.m_zWidth;
			int x;
			if( p.m_hidden ) {
				// Hidden marks keep their position and skip drawing, but still take part in the
				// series stepping below.
				x=p.m_xyIndex;
			}
			else {
				int count = GetNumSeries( (int) p.m_attributesThis.gallery );
				bool bInverted = p.m_firstSeries>p.m_lastSeries;
				int iBar = p.m_currentSeries - f_iSeriesLast;
				bool bReverse = p.m_bDetecting ? !bInverted : bInverted;
				int angle = p.m_scaleInfo.m_bHorizontal ? p.m_engine3D.AngleY : p.m_engine3D.AngleX;
				bool bBackView = p.m_engine3D.Rotated && angle > 180;
				// The bar order flips when the reversal rule matches the back view, so iBar counts
				// from the other end; example: count 4, iBar 1 becomes 2.
				if(bReverse == bBackView)
				{
					iBar = count-1-iBar;
					bInverted = !bInverted;
				}
				int iOffset0=f_iSeriesLast, iOffset1=1+f_iSeriesLast, iOffset2=2+f_iSeriesLast, iOffset3;
				bool bHighLowClose = p.m_attributesThis.gallery == Gallery.HighLowClose;
				// Three-series high-low-close has no open: slots 2 and 3 each shift down one
				// series, and bar 2 is treated as bar 3.
				if(bHighLowClose && !f_bHighLowClose4Series)
				{
					iOffset3 = iOffset2;
					iOffset2 = iOffset1;
					if(iBar == 2)
						iBar = 3;
				}
				else
					iOffset3 = 3+f_iSeriesLast;

				bool bShadow;
				// Shadow bars are the thin parts of the mark; for the other galleries every other
				// bar is one, the parity depending on direction.
				if(bHighLowClose)
					bShadow = bInverted ? iBar != 1 : iBar != 3;
				else
					bShadow = bInverted ? iBar % 2 == 0 : iBar % 2 != 0;

				// Each side-by-side mark gets an equal share of the width; unclustered marks move
				// to their own side slot, clustered ones are centred in the point slot.
				int xLen = p.m_xyWidth / p.m_nSideBySide;
				if( !p.IsFlag( AttributesFlags.Cluster ) )
					x = p.m_xyIndex + p.m_scaleInfo.m_xSign*((p.m_scaleInfo.m_xyDist-p.m_xyWidth+xLen+1)/2+xLen*p.m_nSide);
				else
					x = p.m_xyIndex + p.m_scaleInfo.m_xSign*((p.m_scaleInfo.m_xyDist+1)/2);
				// All bars but candlestick bodies are drawn a third as wide and deep and pushed
				// into the middle third of the depth.
				if( bShadow || p.m_attributesThis.gallery != Gallery.Candlestick )
				{
					xLen /= 3;
					zDepth /= 3;
					zOffset += zDepth;
				}

				// Four-series high-low-close draws nothing for bar 2 and reads the body from
				// series base+2 instead of base+1.
				if( !(bHighLowClose && f_bHighLowClose4Series && iBar == 2) )
				{
					if(bHighLowClose && f_bHighLowClose4Series)
						iOffset1 = iOffset2;
					OpenHighLowClose i = (OpenHighLowClose) iBar;
					switch(i) 
					{
						case OpenHighLowClose.Low:
							// Each case takes the larger or smaller of a pair of series, so the
							// segment end is the same whichever of the two holds the higher value.
							p.m_dValue = Math.Max(Y[iOffset3,p.m_currentPoint], Y[iOffset0,p.m_currentPoint]);
							break;
						case OpenHighLowClose.Open:
							p.m_dValue = Math.Max( Y[iOffset1,p.m_currentPoint], Y[iOffset2,p.m_currentPoint]);
							break;
						case OpenHighLowClose.Close:
							p.m_dValue = Math.Min( Y[iOffset2,p.m_currentPoint], Y[iOffset1,p.m_currentPoint]);
							break;
						case OpenHighLowClose.High:
							p.m_dValue = Math.Min(Y[iOffset3,p.m_currentPoint], Y[iOffset0,p.m_currentPoint]);
							break;
						default: 
						{
							// An iBar outside these cases steps one series without updating the
							// stored previous top.
							seriesStep=1; pointStep=0;
							return;
						}
					}
					bool bClipped;
					// Values are clamped to the visible Y range; a clamped end suppresses the
					// ticks drawn at it.
					if( p.m_dValue > p.m_maxY ) {
						p.m_dValue = p.m_maxY;
						bClipped=true;
					}
					else if( p.m_dValue < p.m_minY ) {
						p.m_dValue = p.m_minY;
						bClipped=true;
					}
					else bClipped=false;
					int iBarTop = p.m_axisY.ValueToPixel( p.m_scaleInfo,p.m_dValue );
					// The first series of the group only records its top, since a segment needs
					// the previous top as its other end.
					if( p.m_bPaint&&p.m_currentSeries!=f_iStartSeries ) {
						int x0,xWidth;
						x0=x-p.m_scaleInfo.m_xSign*xLen/2;
						xWidth = Math.Max( xLen, (int)p.m_attributesThis.markerSize );
						// Open tick: a zero-height bar on the left when upward, on the right
						// otherwise, at the previous top when inverted.
						if( !f_bPrevClipped && !bShadow && p.m_attributesThis.gallery == Gallery.OpenHighLowClose ) {
							int yTick = bInverted ? f_iPrevTop : iBarTop;
							Bar.DrawBarShape( p, f_bUpward ? x0-xWidth : x0+xLen, yTick, xWidth, yTick,
								p.m_p3DMarker.z+zOffset, zDepth, Face.Top|Face.Bottom );
						}
						// A shadow of zero pixel height is skipped unless the chart is 3D.
						if( !bShadow || f_iPrevTop != iBarTop || p.IsFlag( AttributesFlags.Show3D ) ) {
							Bar.DrawBarShape( p, x0, iBarTop, xLen, f_iPrevTop,
								p.m_p3DMarker.z+zOffset, zDepth, Face.All );
						}
						// Close tick on the side opposite the open tick, one pixel tall when
						// borders are off.
						if( !bClipped && !bShadow && p.m_attributesThis.gallery != Gallery.Candlestick ) {
							int y1, y2;
							if( bInverted ) {
								y1 = iBarTop;
								y2 = p.m_bBorders ? iBarTop : iBarTop+1;
							}
							else {
								y1 = p.m_bBorders ? f_iPrevTop : f_iPrevTop-1;
								y2 = f_iPrevTop;
							}
							Bar.DrawBarShape( p, f_bUpward ? x0+xLen : x0-xWidth, y1, xWidth, y2,
								p.m_p3DMarker.z+zOffset, zDepth, Face.Top|Face.Bottom );
						}
					}
					// Kept for the next series of the same group.
					f_iPrevTop=iBarTop;
					f_bPrevClipped=bClipped;
				}
			}

			int iSeries = p.m_currentSeries;
			// In clustered mode the group's last series ends the point: the series counter goes
			// back to the group start and the step moves one point.
			if( p.IsFlag( AttributesFlags.Cluster ) && iSeries == f_iEndSeries ) {
				if( p.m_currentPoint != p.m_lastPoint ) {
					p.m_currentSeries = f_iStartSeries;
					p.m_nThisCluster = p.GetReqSeries( iSeries );
				}
				seriesStep=0; pointStep=1;
				return;
			}
			// Otherwise the marker position follows the computed x, shifted into the same depth
			// third.
			p.m_xyIndex = x;
			p.GetPointPos();
			p.m_p3DMarker.z += zOffset;
			seriesStep=1; pointStep=0;
		}

		private int GetNumSeries( int gallery ) {
			if( gallery == (int) Gallery.HighLowClose )
				return ( f_bHighLowClose4Series ) ? 4 : 3;
			return 4;
		}

		#endregion

		public override string ToString()
		{
			if(f_name!=null)
				return f_name;
			return "HighLow";
		}
		[DefaultValue(false), Browsable(false)]
		public bool HighLowClose4Series
		{
			get{return f_bHighLowClose4Series;}
			set{f_bHighLowClose4Series=value;}
		}
	}

	/// <summary>
	/// Makes design-time sample data for one point: low in the lowest quarter of the range, high in
	/// the top quarter, and open and close in the lower and upper halves between them, randomly
	/// swapped.
	/// </summary>
	internal sealed class RandomGalleryDesign : IGalleryDesign {

		private Gallery		f_gallery;
		private double		f_max,f_min;
		private bool		f_bHighLowClose4Series;

		public RandomGalleryDesign( int gallery,bool a_bHighLowClose4Series) {
			f_gallery=(Gallery) gallery;
			f_bHighLowClose4Series=a_bHighLowClose4Series;
		}
		void IGalleryDesign.GetRandomData( double[] values,Random random,int series,int point,int seriesCount,int pointCount ) {
			int iLow, iHigh, iClose, iOpen;
			// Slot layout per gallery; -1 marks a missing open, and any other gallery leaves
			// values untouched.
			if(f_gallery==Gallery.HighLowClose && !f_bHighLowClose4Series)
			{
				iLow=0;
				iHigh=2;
				iClose=1;
				iOpen=-1;
			}
			else if(f_gallery==Gallery.HighLowClose
				|| f_gallery==Gallery.OpenHighLowClose
				|| f_gallery==Gallery.Candlestick) 
			{
				iLow=0;
				iHigh=3;
				iClose=2;
				iOpen=1;
			}
			else
				return;

			// Example: range 0 to 100 and every random 0.4 give min 10, max 85, a 25 and b 70; 0.4
			// is below 0.5, so they swap and close gets 25, open 70.
			double min = f_min+(f_max-f_min)*random.NextDouble()/4;
			double max = f_min+(f_max-f_min)*(0.75+random.NextDouble()/4);
			double a = min+random.NextDouble()*(max-min)/2, b = max-random.NextDouble()*(max-min)/2;
			if(random.NextDouble() < 0.5)
				ChartUtil.Swap( ref a, ref b );
			values[iLow]=min;
			values[iHigh]=max;
			values[iClose]=b;
			if(iOpen != -1)
				values[iOpen]=a;
		}
		/// <summary>
		/// Until this is called both bounds are zero and every generated value is zero.
		/// </summary>
		void IGalleryDesign.SetRange( double min,double max ) {
			f_max=max;
			f_min=min;
		}
		int IGalleryDesign.DesiredSeries {
			get { return -1; }
		}
		int IGalleryDesign.DesiredPoints {
			get { return -1; }
		}

		string IGalleryDesign.GetLabel( int index ) {
			return null;
		}
	}
}
