/*
 * Draws bar series as 3D shapes (cuboid, cylinder, cone or pyramid) through the paint context's 3D
 * engine. Paint finds this series' horizontal slot inside its category, picks which faces to draw
 * for stacked 3D bars, then hands off to DrawBarShape, which builds begin and end 3D points and
 * swaps axes for horizontal charts. GetProperties reports flags for each state and adds SideBySide
 * unless Overlap is set. Setting Overlap recomputes the global attributes' properties and repaints
 * only after SetAmbient has supplied an ambient.
 */
using System;
using System.ComponentModel.Design.Serialization;
using Font = System.Drawing.Font;
using System.Drawing;
using System.Windows.Forms;
using DravoTec.WinForms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Galleries
{
	[DesignerSerializer("DravoTec.Designer.GalleryObjSerializer,DravoTec.Designer, Version=7.0.2664.18405", typeof (CodeDomSerializer))]
  public sealed class Bar : IGalleryType, IRequiresAmbient, IPersistable
	{
		/// <summary>
		/// Null until SetAmbient runs; while null, the Overlap setter only stores the value.
		/// </summary>
		IAmbient mIAmbient;
		/// <summary>
		/// Set from the DesignString attribute; when non-null it replaces the default ToString
		/// text.
		/// </summary>
		string mToString;
		bool overlap;

		public Bar()
		{
		}

		void IRequiresAmbient.SetAmbient(IAmbient ambient)
		{
			mIAmbient = ambient;
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			// The same call serves saving and loading, reading or writing the field by ref with
			// false as its default.
			persist.Serialize("Overlap", ref this.overlap, false);
		}

		void IGalleryType.Reset()
		{
		}

		int IGalleryType.GetNumSeries(int state)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int state)
		{
			// For states other than 2, 12 and 20 no flags are set here, so the result is either
			// empty or SideBySide alone.
			GalleryProp gp = default(GalleryProp);
      switch (state)
      {
        case 2:
          gp = GalleryProp.Stacked | GalleryProp.Horz | GalleryProp.Cylinder | GalleryProp.Axis | GalleryProp.UseIniValues;
          break;
        case 12:
          gp = GalleryProp.Horz | GalleryProp.Cylinder | GalleryProp.Axis;
          break;
        case 20:
          gp = GalleryProp.Stacked | GalleryProp.Horz | GalleryProp.Cylinder | GalleryProp.Axis | GalleryProp.UseIniValues | GalleryProp.AlwaysHorz;
          break;
      }
      if (overlap == false)
        gp |= GalleryProp.SideBySide;
      return gp;
		}

		object IGalleryType.GetAttr(int state, GalleryAttribute attrib, object data,  PaintMarkBase pmb)
		{
      switch (attrib)
			{
        case GalleryAttribute.Highlight:
          return Chart.GetPointAttributes(Gallery.Bar, data);
        case GalleryAttribute.DesignString:
          // A non-string payload stores null, which makes ToString fall back to "Bar".
          mToString = data as string;
          return null;
        default:
				  return null;
		  }
		  
	  }
		
		void IGalleryType.Paint(int state, PaintMarkBase pm, out int regions, out int altRegions)
		{
			int xVal = pm.m_xyValue;
			int wid = 0;
			// Centers a bar of m_xyWidth inside a slot of m_xyDist starting at m_xyIndex, with
			// m_xSign giving the direction; e.g. dist 20 and width 11 give (20-11+1)/2 = 5, so
			// xPos = index + 5*sign.
			int xPos = pm.m_xyIndex + pm.m_scaleInfo.m_xSign * ((pm.m_xyDist - pm.m_xyWidth + 1) / 2);
			
			if (pm.m_nSideBySide > 1)
			{
				// The offsets for side n and n+1 bound this series' share of the slot, and Abs
				// keeps the width positive when m_xSign is negative.
				int xEnd = xPos + pm.m_scaleInfo.m_xSign * ChartUtil.GetSideOffset(pm.m_nSide + 1, pm.m_xyWidth, pm.m_nSideBySide);
				xPos += pm.m_scaleInfo.m_xSign * ChartUtil.GetSideOffset(pm.m_nSide, pm.m_xyWidth, pm.m_nSideBySide);
				wid = Math.Abs(xEnd - xPos);
			}
			else
			{
        // Otherwise the bar uses m_xyWidth divided by m_nSideBySide, kept at least one pixel wide.
        wid = Math.Max(pm.m_xyWidth / pm.m_nSideBySide, 1);
			}

			if (pm.m_bPaint)
			{
        Face face = Face.All;
				// Stacked 3D bars start with only their four sides, so that neighbouring segments
				// don't draw shared caps.
				if (pm.m_attributesThis.stacked != Stacked.None && pm.IsFlag(AttributesFlags.Show3D))
				{
					face = Face.Front | Face.Back | Face.Right | Face.Left;
					// While m_bDetecting is set, caps are chosen only for the last series.
					if (!pm.m_bDetecting || pm.m_currentSeries == pm.m_lastSeries)
					{
						bool first;
						// With multi-stacking, the first segment is the one whose marker value
						// equals its own value.
						if (pm.m_scaleInfo.m_multiStacked)
							first = pm.m_dMarkerValue == pm.m_dValue;
						else
							first = pm.m_currentSeries == pm.m_firstSeries;

						// Only the first segment gets both caps; the others are flagged by whether
						// value times pixels-per-unit is positive.
						if (first)
						{
						  face |= Face.Top|Face.Bottom;
						}
						else if (pm.m_dValue * pm.m_axisY.PixelsPerUnit > 0)
							face |= Face.StackedAbove;
						else
							face |= Face.StackedBelow;
					}
				}

				// Border effect bits are merged in only when not detecting.
				if (!pm.m_bDetecting)
					face |= (Face)pm.m_attributesThis.borderEffect;

				// The bar runs from the value pixel (passed as DrawBarShape's yEnd) to the
				// zero-line pixel (passed as hgt).
				int yEnd = pm.m_xyZero;
				DrawBarShape(pm, xPos, xVal, wid, yEnd,pm.m_p3DMarker.z,pm.m_zWidth,face);
			}

			// The index is moved to the bar's center before GetPointPos, even when nothing was
			// painted.
			pm.m_xyIndex = xPos + pm.m_scaleInfo.m_xSign * wid / 2;
			pm.GetPointPos();

			// Unstacked bars that are clustered or flat report one alt region; all others report
			// one region.
			if ((pm.IsFlag(AttributesFlags.Cluster) || !pm.IsFlag(AttributesFlags.Show3D)) &&
				pm.m_attributesThis.stacked == Stacked.None && !pm.m_scaleInfo.m_multiStacked)
			{
				regions = 0;
				altRegions = 1;
				return;
			}

			regions = 1;
			altRegions = 0;
		}

		internal static void DrawBarShape(PaintMarkBase pm,int beg,int yEnd,int wid,int hgt, int z0, int dz, Face face)
		{
			z0 = Math.Max(z0, 0);
			wid = Math.Max(wid, 1);

			// A zero-length bar in a flat, borderless chart is stretched by one pixel.
			if (yEnd == hgt && !pm.IsFlag(AttributesFlags.Show3D) && !pm.m_bBorders)
				hgt++;

			bool cube = pm.m_attributesThis.gallery == Gallery.Cube;
			int lastValue = pm.m_xyLastValue;
			// Cube ends one bar width past the last value pixel, toward the bar; e.g. lastValue
			// 100, wid 10 and hgt < yEnd give 90. The result is clamped between m_maxYPix and
			// m_minYPix, and nothing is drawn if it collapses onto the start.
			int cubeEnd = lastValue + ((hgt < yEnd) ? -wid : wid);
			if (cube)
			{
				hgt = Math.Min(cubeEnd, pm.m_minYPix);
				hgt = Math.Max(hgt, pm.m_maxYPix);
				if (hgt == yEnd)
					return;
			}

			if (pm.m_scaleInfo.m_bHorizontal)
			{
				// Turns the bar sideways: x runs from the zero pixel to the value pixel, and y
				// spans beg to beg+sign*(wid-1), both y ends shifted down by one.
				int w = wid - 1;
				wid = yEnd - hgt;
				yEnd = beg + pm.m_scaleInfo.m_xSign * w;
				ChartUtil.Swap(ref beg, ref hgt);
				yEnd--;
				hgt--;
			}

			Point3D pBeg = new Point3D();
			pBeg.x = beg;
			pBeg.y = yEnd;
			pBeg.z = z0;
			Point3D pEnd = new Point3D();
			pEnd.x = beg + wid;
			pEnd.y = hgt;
			pEnd.z = z0 + dz;

      Brush br = null;
      // The clipped brush is passed only when the point is clipped; otherwise null.
      if (pm.m_clippedFlags != Outside.None)
      {
        br = pm.m_brushClipped;
      }

			Flag3D flag = Flag3D.None;
			if (pm.m_scaleInfo.m_bHorizontal)
				flag |= Flag3D.Horizontal;
      if (pm.IsFlag(AttributesFlags.InternalBorder))
        flag |= Flag3D.InternalBorder;

			// Any other shape value draws nothing.
			switch(pm.m_attributesThis.barShape)
			{
				case BarShape.Rectangle:
					pm.m_engine3D.Cuboid(pm.m_gx,
						pBeg,
						pEnd,
						pm.m_brushFill,
            pm.m_penBorder,
            br,
						face,
						flag);
					break;
				case BarShape.Cylinder:
					pm.m_engine3D.Cylinder(pm.m_gx,
						pBeg,
						pEnd,
						pm.m_brushFill,
						pm.m_penBorder,
						br,
						face,
						flag);
					break;
				case BarShape.Cone:
				case BarShape.Pyramid:
					int angleBegin = 0;
					int angleSweep = 0;
					// Stacked cones and pyramids get the pixel length of the whole stack total
					// (100, or 1 for percentage labels, in Stacked100) and of this segment (value
					// minus marker value); unstacked ones get 0 for both.
					if(pm.m_attributesThis.stacked != Stacked.None)
					{
						double pos;
						if (pm.m_attributesThis.stacked == Stacked.Stacked100)
						{
							if (pm.m_axisY.LabelsFormat.IsPercentage)
								pos = 1;
							else
								pos = 100;
						}
						else if (pm.m_dValue < 0)
							pos = pm.m_dTotalValueN;
						else
							pos = pm.m_dTotalValueP;

						angleBegin = pm.m_axisY.DistanceToPixel(pos);
						angleSweep = pm.m_axisY.DistanceToPixel(pm.m_dValue - pm.m_dMarkerValue);
					}
					if (pm.m_attributesThis.barShape == BarShape.Cone)
					{
						pm.m_engine3D.Cone(pm.m_gx,
										pBeg,
										pEnd,
										pm.m_brushFill,
										pm.m_penBorder,
										br,
										face,
										flag,
										angleBegin,
										angleSweep);
					}
					else
					{
						pm.m_engine3D.Pyramid(pm.m_gx,
										pBeg,
										pEnd,
										pm.m_brushFill,
										pm.m_penBorder,
										br,
										face,		
										flag,
										angleBegin,
										angleSweep,
										4);
					}
					break;
			}
		}

		public override string ToString()
		{
			if(mToString != null)
				return mToString;
			return "Bar";
		}

		[System.ComponentModel.DefaultValue(false)]
		[SfxDescription("Bar.Overlap")]
		[System.ComponentModel.NotifyParentProperty(true)]
		public bool Overlap {
			get {
				return overlap;
			}
			set {
				overlap = value;
				if(mIAmbient!=null)
			  {
				  AttributesBase attributes = mIAmbient.GlobalAttributes;
				  // Recomputes properties through the global gallery type for the global gallery,
				  // so the new SideBySide flag takes effect before repainting.
				  attributes.typeProp = attributes.galleryType.GetProperties((int)attributes.gallery);
				  mIAmbient.Repaint(RepaintFlags.UpdateComputedValues | RepaintFlags.UpdateDataRange | RepaintFlags.UpdateSurface);
        }
			}
		}
	};
}
