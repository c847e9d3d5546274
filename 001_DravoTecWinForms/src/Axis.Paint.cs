/*
 * Paints an axis and, when the detector is in detecting mode, hit-tests it through the same
 * routine. PaintAxis builds an AxisPaintInfo from the detector's scale info and graphics. It
 * checks the embedded scroll bar first, then axis sections, then the axis area, and returns
 * Detected early on a hit. Otherwise it paints grid and labels, the title and finishing steps,
 * passing the same AxisPaintInfo by reference so each step sees earlier results. FindSection maps
 * a point to a section.
 */
namespace DravoTec.WinForms
{
	using System;
	using System.Drawing;
	using System.Drawing.Imaging;
	using System.Drawing.Drawing2D;
	
	using DravoTec.WinForms;
	using DravoTec.WinForms.Adornments;
	using DravoTec.WinForms.Internal;
	using DravoTec.WinForms.Internal.Highlight;
	
	/// <summary>
	/// Represents an axis;
	/// </summary>
	public abstract partial class Axis : AxisSectionBase, IPersistable,
	ILegendItemCollection, IScrollBarContainer, IUIObjPaint, IUIObjectTrack, IHighlightObject, IRequiresAmbient, IRequiresIndex, IDisposable
	{
		/// <summary>
		/// Searches sections from last to first, so a later section wins where ranges overlap;
		/// returns null when there are no sections or none matches.
		/// </summary>
		AxisSection FindSection(MarkHitDetector detector, int x, int y)
		{
			double value;
			int index;
			AxisSection candidate;
			if (sections != null)
			{
				int count;
				// In 3D a pixel cannot be turned straight into a value, so each section's range is
				// filled through the detector and its DetectCheck decides the hit.
				if (detector.IsFlag(AttributesFlags.Show3D))
				{
					count = sections.Count - 1;
					while (count >= 0)
					{
						AxisSection axisSection = sections[count];
						detector.FillAxisRange(detector.m_brushFill, detector.m_attributesThis.color, axisSection.From, axisSection.To, this);
						if (detector.DetectCheck())
						{
							return axisSection;
						}
						count--;
					}
				}
				else
				{
					// In 2D the coordinate along the axis direction becomes an axis value and is
					// compared inclusively, so value 5 matches a section from 5 to 10.
					int pixel = IsHorizontal(detector.m_scaleInfo) ? x : y;
					value = this.PixelToValue(pixel);
					for (index = sections.Count - 1; index >= 0; index--)
					{
						candidate = sections[index];
						if (value <= candidate.To && value >= candidate.From)
						{
							return candidate;
						}
					}
				}
			}
			return null;
		}

		internal AxisPaint PaintAxis(MarkHitDetector detector, Rectangle[] rects, ref RepaintFlags repaint, AxisPaint paint, out AxisSection section)
		{
			section = null;
			// Nothing is painted or detected when the axis should not paint or its step setting is
			// zero.
			if (!this.ShouldPaint())
			{
				return AxisPaint.None;
			}
			if (this.stepSetting == 0.0)
			{
				return AxisPaint.None;
			}
			autoScale = false;
			ScaleInfoBase scaleInfo = detector.m_scaleInfo;
			IGraphicsEx gx = detector.m_gx;
			bool show3D = detector.IsFlag(AttributesFlags.Show3D);
			AxisPaintInfo axisPaintInfo = this.PreparePaintInfo(scaleInfo, gx, show3D, rects);
			// A visible scroll bar is hit-tested before anything else; when it is not visible the
			// embedded scroll bar reference is dropped.
			if (axisPaintInfo.scrollBarVisible)
			{
				if (detector.m_bDetecting)
				{
					if (embeddedScrollBar.IsHit(detector.m_xDetect, detector.m_yDetect))
					{
						return AxisPaint.Detected;
					}
				}
				else
				{
					this.PaintAxis(detector, rects[5], ref axisPaintInfo);
				}
			}
			else
			{
				embeddedScrollBar = null;
			}
			HighlightState highlightState = HighlightState.Normal;
			bool paintGridAndLabels = (paint & (AxisPaint.Grid | AxisPaint.Labels)) != AxisPaint.None;
			if (detector.m_bDetecting)
			{
				if (this.sections != null)
				{
					// Section hits count only inside the chart rectangle.
					if (detector.m_rcChart.Contains(detector.m_xDetect, detector.m_yDetect))
					{
						section = this.FindSection(detector, detector.m_xDetect, detector.m_yDetect);
						if (section != null)
						{
							section.m = false;
							return AxisPaint.Detected;
						}
					}
				}
				if (!detector.m_rotatedView)
				{
					// Area detection replaces grid and label work for this pass and is skipped in
					// a rotated view.
					if ((this.axisStyles & AxisStyles.DetectArea) != 0)
					{
						axisPaintInfo.axisPaintRet = this.HitTestArea(detector, ref axisPaintInfo, ref section);
						paintGridAndLabels = false;
					}
				}
			}
			if (paintGridAndLabels)
			{
				if (axisPaintInfo.bHorz)
				{
					// True while the repaint bit for this axis's side is still clear: bit 2 for
					// secondary and bit 8 for primary horizontal axes, bit 4 and bit 1 for
					// vertical ones.
					axisPaintInfo.bFirstInGroup = ((int)repaint & 2) == 0 && axisPaintInfo.bAxis2 || ((int)repaint & 8) == 0 && !axisPaintInfo.bAxis2;
				}
				else
				{
					axisPaintInfo.bFirstInGroup = ((int)repaint & 4) == 0 && axisPaintInfo.bAxis2 || ((int)repaint & 1) == 0 && !axisPaintInfo.bAxis2;
				}
				if (!axisPaintInfo.scrollBarVisible && !axisPaintInfo.bFirstInGroup)
				{
					this.b(detector, rects, ref axisPaintInfo);
				}
				Color color;
				if (detector.IsStyle(ChartStyles.Monochrome))
				{
					color = Color.Black;
				}
				else
				{
					color = this.TextColor;
				}
				Color textColor = color;
				Color labelColor = color;
				Color interlacedColor = this.Grids.InterlacedColor;
				highlightState = this.ApplyHighlightColors(detector, ref labelColor, ref interlacedColor);
				axisPaintInfo.highlightGridState = highlightState;
				// Only the grid state is downgraded from Highlighted; highlightState keeps the
				// original for the title.
				if (axisPaintInfo.highlightGridState == HighlightState.Highlighted)
				{
					axisPaintInfo.highlightGridState = HighlightState.Normal;
				}
				int drawTextParam = this.GetLabelTextStyle(detector, rects, ref axisPaintInfo, out var drawTextStyle);
				Size size = this.ComputeLabelSize(stepSetting, axisPaintInfo.clipped, axisPaintInfo.bHorz, axisPaintInfo.useTwoLevels, axisPaintInfo.szLabel);
				axisPaintInfo.rcLabel = GetLabelRect(axisPaintInfo.alignment, axisPaintInfo.lineAlignment, size);
				// Labels are forced onto one line for the SingleLine style, for missing labels or
				// for two-level labels; otherwise they word-break only when clipped.
				if ((axisStyles & AxisStyles.SingleLine) != AxisStyles.None || !axisPaintInfo.hasLabels || axisPaintInfo.useTwoLevels)
				{
					drawTextStyle |= DrawTextStyles.SingleLine;
				}
				else
				{
					if (axisPaintInfo.clipped)
					{
						drawTextStyle |= DrawTextStyles.WordBreak;
					}
				}
				if (!axisPaintInfo.clipped)
				{
					drawTextStyle |= DrawTextStyles.NoClipping;
				}
				if (axisPaintInfo.hasLabels)
				{
					if ((axisStyles & AxisStyles.FixRightAligned) != AxisStyles.None)
					{
						drawTextStyle |= DrawTextStyles.RightAlignBug;
					}
				}
				// In the pass after the series, GridFront asks the caller through the return flags
				// to paint the grid afterwards.
				axisPaintInfo.back = !((paint & AxisPaint.Before) == AxisPaint.None);
				if (!axisPaintInfo.back)
				{
					if ((this.axisStyles & AxisStyles.GridFront) != AxisStyles.None)
					{
						axisPaintInfo.axisPaintRet |= (AxisPaint.Grid | AxisPaint.After);
					}
				}
				double minValue;
				double maxValue;
				this.GetLimits(out minValue, out maxValue, true);
				SectionAttributes attributes = default(SectionAttributes);
				attributes.drawText = new DrawText(labelColor, axisPaintInfo.alignment, axisPaintInfo.lineAlignment, drawTextStyle, drawTextParam);
				attributes.drawText.Trimming = this.labelTrimming;
				attributes.font = ambientFont.Get(this.Ambient);
				attributes.colorInterlaced = interlacedColor;
				attributes.interlaced = this.Grids.Interlaced;
				this.PaintGridAndLabels(detector, rects, repaint, paint, ref attributes, ref axisPaintInfo, minValue, maxValue);
				// PaintGridAndLabels can report a hit section through axisPaintInfo.
				section = axisPaintInfo.axisSection;
				// Labels were drawn with the possibly highlighted color; the next call uses the
				// plain text color.
				attributes.drawText.Color = textColor;
				this.a(detector, ref axisPaintInfo, ref attributes, axisPaintInfo.xAct, axisPaintInfo.yAct);
				attributes.drawText.Dispose();
			}
			// A hit found while detecting grid and labels returns before the title and finishing
			// steps.
			if (detector.m_bDetecting)
			{
				if ((axisPaintInfo.axisPaintRet & AxisPaint.Detected) != AxisPaint.None)
				{
					return axisPaintInfo.axisPaintRet;
				}
			}
			this.a(rects, ref axisPaintInfo);
			// Adds this axis's repaint bits to the caller's flags, which the bFirstInGroup test
			// reads on later calls.
			repaint |= repaintFlags;
			if ((paint & AxisPaint.Title) != AxisPaint.None)
			{
				this.PaintTitle(detector, paintRect, ref axisPaintInfo, highlightState);
			}
			gx.CurrentObject = null;
			this.FinishPaint(detector, paint, ref axisPaintInfo);
			return axisPaintInfo.axisPaintRet;
		}
	}
}
