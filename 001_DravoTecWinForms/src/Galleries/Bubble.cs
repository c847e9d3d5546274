/*
 * Plots XY bubbles whose diameter comes from a paired series, so series are consumed two at a
 * time. Paint toggles a flag on every call and skips alternate calls, which pass no drawing but
 * still report a region. The drawn call reads the next series' Y value at the current point and
 * scales it against that series' Y axis range to a diameter. RandomDataDesign, returned for the
 * DesignObject attribute, supplies design-time random values. Paint dereferences the ambient, so
 * SetAmbient must run first.
 */
using System;
using System.Windows.Forms;
using DravoTec.WinForms;
using DravoTec.WinForms.Internal;
using System.ComponentModel.Design.Serialization;

namespace DravoTec.WinForms.Galleries
{
	/// <summary>
	/// Fills only index 1 of the values array, leaving the other entries as the caller set them.
	/// </summary>
	internal sealed class RandomDataDesign : IGalleryDesign
	{
		double mRange;
		double mStart;

		public RandomDataDesign()
		{
		}

		void IGalleryDesign.GetRandomData(double[] values, Random random, int series, int point, int maxSeries, int maxPoints)
		{
			// With SetRange(0, 100), mStart is 50 and mRange 100, so values fall in 50 + r*50,
			// i.e. [50, 100).
			double value = mStart + random.NextDouble() * (mRange - mStart);
			values[1] = value;
		}

		void IGalleryDesign.SetRange(double min, double max)
		{
			mStart = min + ((max - min) / 2);
			mRange = max - min;
		}

		int IGalleryDesign.DesiredSeries
		{
			get
			{
				return (-1);
			}
		}

		int IGalleryDesign.DesiredPoints
		{
			get
			{
				return (-1);
			}
		}

		string IGalleryDesign.GetLabel(int series)
		{
			return null;
		}

	}
	

  public sealed class Bubble : IGalleryType, IRequiresAmbient, IPersistable
	{
		/// <summary>
		/// Used both as the constructor value and as the persistence default.
		/// </summary>
		const int DefaultBubbleSize = 20;
		IAmbient mIAmbient;
		int maximumBubbleSize;
		/// <summary>
		/// Alternates on each Paint call; Reset clears it so a new pass starts on a drawing call.
		/// </summary>
		bool flip;

		public Bubble()
		{
			maximumBubbleSize = DefaultBubbleSize;
		}

		void IRequiresAmbient.SetAmbient(IAmbient ambient)
		{
			mIAmbient = ambient;
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			persist.Serialize("MaximumBubbleSize", ref maximumBubbleSize, DefaultBubbleSize);
		}

		void IGalleryType.Reset()
		{
			flip = false;
		}

		int IGalleryType.GetNumSeries(int state)
		{
			return 2;
		}

		GalleryProp IGalleryType.GetProperties(int state)
		{
			GalleryProp gp;
			gp = GalleryProp.Horz | GalleryProp.Marker | GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis;
			return gp;
		}

		object IGalleryType.GetAttr(int state, GalleryAttribute attrib, object data,  PaintMarkBase pm)
		{
			switch(attrib)
			{
				case GalleryAttribute.DesignObject:
					return new RandomDataDesign();
			}
			return null;
		}
		
		void IGalleryType.Paint(int state, PaintMarkBase pm, out int regions, out int altRegions)
		{
			bool skip;
			// In ascending series order the call is skipped when flip is set, in descending order
			// when it isn't; equal first and last series never skip.
			if (pm.m_firstSeries < pm.m_lastSeries)
				skip = flip;
			else
				skip = pm.m_firstSeries > pm.m_lastSeries && !flip;

			if ( skip )
			{
				pm.m_bPaint = false;
				regions = 1;
				altRegions = 0;
				flip = !flip;
				return;
			}
			flip = !flip;

			int xVal = pm.m_p3DMarker.x;
			int yVal = pm.m_p3DMarker.y;
			AxisX ax;
			AxisY ay;

			// Axes of the next series, which holds the bubble sizes.
			mIAmbient.GetSeriesAxes(pm.m_currentSeries + 1,out ax,out ay);

			double sense;
			// Without a following series, the size value is 0.
			if (pm.m_currentSeries + 1 >= pm.m_scaleInfo.m_seriesCount)
				sense = 0;
			else
				sense = DataValues.ToValidValue(pm.m_scaleInfo.m_data.Y[pm.m_currentSeries + 1, pm.m_currentPoint]);
			
			int minDim = Math.Min(pm.m_rcThisPane.Width, pm.m_rcThisPane.Height);
			double min, max;
			ay.GetMinMaxScalePos(out min, out max, true);
			// E.g. axis 0 to 100, size value 50, MaximumBubbleSize 20 and a 400-pixel short side
			// give 0.5 * (20*400/200) = 20 pixels.
			int diameter = (int)(((sense-min) / (max-min)) * (MaximumBubbleSize * minDim / 200.0));

			// Clipped points are not drawn, and the clip region is set only around the marker and
			// then restored to m_regionFull.
			if (pm.m_bPaint && pm.m_clippedFlags == Outside.None)
			{
				if ( pm.m_regionClip != null )
					pm.m_gx.Clip = pm.m_regionClip;
				// The marker sits at the middle of the point's depth.
				pm.DrawMarker(xVal, yVal, pm.m_p3DMarker.z + pm.m_zDist / 2, diameter);
				if ( pm.m_regionClip != null )
					pm.m_gx.Clip = pm.m_regionFull;
			}
			regions = 1;
			altRegions = 0;
		}

		void UpdateUI()
		{
			if(mIAmbient!=null)
			   mIAmbient.Repaint(RepaintFlags.UpdateComputedValues | RepaintFlags.UpdateDataRange);
		}

		public override string ToString()
		{
			return "Bubble";
		}

		[SfxDescription("Bubble.MaximumBubbleSize")]
		[System.ComponentModel.DefaultValue(DefaultBubbleSize)]
		public int MaximumBubbleSize {
			get {
				return this.maximumBubbleSize;
			}
			set {
				// Repaints without recomputing gallery properties, since they don't depend on
				// size.
				this.maximumBubbleSize = value;
				UpdateUI();
			}
		}
	};
}
