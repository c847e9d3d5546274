/*
 * Draws a smoothed curve through a chart series, optionally filled down to the zero line, in two
 * passes over the same points. In the collecting pass, Paint stores each non-null point's pixel
 * position in mPoints after mSidesN padding slots. IsPainting also records each connected run as
 * four integers in mBorders. On the last point, TransferData pads both ends with neighbouring
 * values from outside the range, solves spline coefficients if native curve drawing is off, and
 * freezes the records into mBordersArray. In the drawing pass, each record is drawn once, either
 * as a native curve at mTension or pixel by pixel from the spline, and markers are painted; the
 * same drawing code answers hit tests.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;


namespace DravoTec.WinForms.Galleries{
	[DesignerSerializer("DravoTec.Designer.GalleryObjSerializer,DravoTec.Designer, Version=7.0.2664.18405", typeof(CodeDomSerializer))]
	public sealed class Curve:IGalleryType, IPersistable, IRequiresAmbient
	{	
		/// <summary>
		/// Stays null until SetAmbient is called, and Invalidate does nothing while it is null.
		/// </summary>
		private IAmbient Ambient = null;
		private int mLastX;
		private int mLastY;
		private int mMarkerCount;
		private bool mCurveDetecting;
		/// <summary>
		/// Pixel positions of collected points, with mSidesN padding slots before and after the
		/// real points.
		/// </summary>
		private Point[] mPoints = null;
		/// <summary>
		/// mA, mB and mC hold the diagonal, right-hand side and solved second-derivative terms of a
		/// natural cubic spline, indexed by slot in mPoints.
		/// </summary>
		private double[] mA = null;
		private double[] mB = null;
		private double[] mC = null;
		/// <summary>
		/// Run records, four ints each: the closing flag, the run's first data index, its start
		/// slot and its end slot (exclusive).
		/// </summary>
		private ArrayList mBorders = null;
		private int[]	 mBordersArray = null;
		/// <summary>
		/// Slot in mPoints where the currently open run starts.
		/// </summary>
		private int mBordersOffset;
		private int mFirst;
		private int mIndex;
		private bool mUseCap;
		private bool mUseJoin;
		private int mSidesN;
		/// <summary>
		/// Slot of the last point stored in the collecting pass; TransferData pads after it.
		/// </summary>
		private int mLast;
		private float mTension;
		private bool mNative;
		private string mDesignString;

		public Curve()
		{
			this.mSidesN = 2;
			this.mNative = true;
			this.mTension = 0.5f;
		}

		#region IPersistable Members

		/// <summary>
		/// Saves Native and Tension, with the same defaults the constructor sets.
		/// </summary>
		void IPersistable.Serialize(bool check, IPersistBase ps){
			ps.Serialize("Native", ref this.mNative, true);
			ps.Serialize("Tension", ref this.mTension, 0.5F);
		}

		#endregion

		#region IRequiresAmbient Members

		void IRequiresAmbient.SetAmbient(IAmbient ambient) {
			Ambient = ambient;
		}

		#endregion

		#region IGalleryType Members

		void IGalleryType.Reset()
		{
			this.ClearState();
		}

		/// <summary>
		/// Readies the object for a new collecting pass; mBorders must already exist, so InitCurve
		/// has to run first, as Paint does on the first point.
		/// </summary>
		internal void ClearState() {
			this.mMarkerCount = this.mSidesN;
			this.mCurveDetecting = false;
			this.mBordersOffset = this.mSidesN;
			this.mBorders.Clear();
			this.mBordersArray = null;
			this.mIndex = 0;
		}

		int IGalleryType.GetNumSeries(int mListIndex)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int mListIndex)
		{
			// List index 6 gets NeedPen and Marker in place of MustCluster; every other index gets
			// the shorter set.
			if(mListIndex == 6)
				return GalleryProp.NeedPen 
					| GalleryProp.Connected
					| GalleryProp.Marker
					|GalleryProp.XY
					|GalleryProp.Centered
					|GalleryProp.Axis
					|GalleryProp.NoClip
					;
			return GalleryProp.Connected
				| GalleryProp.MustCluster
				|GalleryProp.XY
				|GalleryProp.Centered
				|GalleryProp.Axis
				|GalleryProp.NoClip
				;
		}

		object IGalleryType.GetAttr(int mListIndex, GalleryAttribute attribute, object param, PaintMarkBase pm)
		{
			switch(attribute){
				case GalleryAttribute.NumSeriesPaint:
				{
					return null;
				}
				case GalleryAttribute.Highlight:
				{
					return Chart.GetPointAttributes(Gallery.Lines, param);
				}
				// The stored text replaces the default name returned by ToString.
				case GalleryAttribute.DesignString:{
					this.mDesignString = param as string;
					return null;
				}
			}
			return null;
		}
		#endregion

		#region Curve Painting

		/// <summary>
		/// Called once per point and per pass: while mCurveDetecting is false it only collects, and
		/// afterwards it draws the records and markers.
		/// </summary>
		void IGalleryType.Paint(int mListIndex, PaintMarkBase pm, out int unitsPerSidePrev, out int unitsPerSideNext)
		{
			unitsPerSidePrev = 0;
			unitsPerSideNext = 1;

			if (pm.m_bFirst) {
				// InitCurve must come before ClearState because ClearState clears mBorders, which
				// InitCurve creates.
				this.InitCurve(pm);
				this.ClearState();
				this.mFirst = pm.m_firstPoint;
			}

			int markerX = pm.m_p3DMarker.x;
			int markerY = pm.m_p3DMarker.y;

			if (!this.mCurveDetecting) {
				bool hasValue = pm.m_dValue != double.MaxValue;
				if (!hasValue && pm.m_currentPoint != pm.m_lastPoint) // null
					return;
				// A hidden point closes the run collected so far and is not stored itself.
				if (pm.m_hiddenCount != 0 && hasValue) {
					bool newSegment;
					if (pm.m_hidden) {
						newSegment = this.IsPainting(pm, true);
						hasValue = false;
					} else
						newSegment = true;
					if (newSegment) {
						this.mFirst = pm.m_currentPoint;
						this.mBordersOffset = this.mMarkerCount;
					}
				}
				// When the brush or pen changes after at least one point is stored, the open run
				// is closed, and the new run starts one point back so the two styles stay joined.
				if ((pm.m_flags & (PaintMarkFlags.NewBrush | PaintMarkFlags.NewPen)) != 0 &&
					this.mMarkerCount != this.mSidesN &&
					hasValue &&
					this.IsPainting(pm, false)) {
					this.mFirst = pm.m_currentPoint - pm.m_pointSign;
					this.mBordersOffset = this.mMarkerCount - 1;
				}
				if (hasValue) {
					this.mPoints[this.mMarkerCount].X = markerX;
					this.mPoints[this.mMarkerCount].Y = pm.m_xyValue;
					this.mLast = this.mMarkerCount;
					this.mMarkerCount++;
				}
				// m_nValues counts every non-null value seen in the collecting pass.
				if (pm.m_dValue != double.MaxValue)
					pm.m_nValues++;
				// On the last point, the final run is closed and the mode switches to drawing. The
				// current point is set one step before the first point, so the next step lands on
				// the first point again, and TransferData prepares the arrays.
				if (pm.m_currentPoint == pm.m_lastPoint) {
					this.IsPainting(pm, true);
					this.mCurveDetecting = true;
					this.mMarkerCount = this.mSidesN;
					pm.m_currentPoint = pm.m_firstPoint - pm.m_pointSign;
					pm.m_bHitMarker = false;
					this.mFirst = pm.m_firstPoint;
					this.TransferData(pm);
				}
				this.mIndex = 0;
				return;
			}

			// A record is drawn when the walk reaches the point just after the record's first data
			// point, so records are drawn in order, each once, and mIndex moves on by one record.
			if (this.mIndex < this.mBordersArray.Length && this.mBordersArray[this.mIndex + 1] == pm.m_currentPoint - pm.m_pointSign) {
				this.TransferData(pm, this.mIndex, this.mIndex + 4);
				this.mIndex += 4;
			}
			// Markers are drawn only in 2D and only for plain Curve points, not CurveArea.
			bool drawMarker = !pm.IsFlag(AttributesFlags.Show3D) && pm.m_attributesThis.gallery == Gallery.Curve;
			Line.PaintPoint(pm, this.mLastX, this.mLastY, pm.m_p3DMarker.x, pm.m_p3DMarker.y, drawMarker);
			if (pm.m_dValue != double.MaxValue)
				this.mMarkerCount++;
			// After the last point, state is reset so the next paint starts collecting again.
			if (pm.m_currentPoint == pm.m_lastPoint)
				this.ClearState();
			this.mLastX = markerX;
			this.mLastY = markerY;
		}

		/// <summary>
		/// Sizes the arrays to the mark count plus mSidesN slots on each side; for example, 10
		/// marks give 14 slots. They are reallocated only when that size changes.
		/// </summary>
		private void InitCurve(PaintMarkBase pm) {
			int count = pm.m_scaleInfo.m_nNumMark;
			if (pm.IsFlag(AttributesFlags.Show3D)) {
				this.mUseCap = false;
			} else {
				GraphicsExCaps caps = pm.m_gx.Caps;
				this.mUseCap = (caps & GraphicsExCaps.HasNativeLineCap) != 0;
				this.mUseJoin = (caps & GraphicsExCaps.HasNativeLineJoin) != 0;
			}
			// With Native off, the spline is always computed and drawn by this class, whatever the
			// graphics caps allow.
			if(!this.mNative)
				this.mUseCap = false;
			if (this.mBorders == null)
				this.mBorders = new ArrayList();
			count += this.mSidesN * 2;
			if (this.mPoints == null || this.mPoints.Length != count) {
				this.mPoints = new Point[count];
				this.mA = new double[count];
				this.mB = new double[count];
				this.mC = new double[count];
			}
		}

		/// <summary>
		/// Draws the rightMax segments that start at slot left, where mark is the data index of
		/// slot left. It returns false only when a hit test finds the curve, and in that case it
		/// leaves the hit point in pm.m_currentPoint.
		/// </summary>
		private bool DetectXy(PaintMarkBase pm, int left, int rightMax, int mark) {
			int count = this.mPoints.Length;
			if (left >= count)
				return true;
			int right = Math.Min(count - left - 1, rightMax);
			// For hit tests on computed curves or X data, each segment is drawn and tested on its
			// own through a recursive call with rightMax 1, so the first segment hit gives the
			// point.
			if (pm.m_bDetecting &&
				((pm.m_flags & PaintMarkFlags.UseXData) != 0 || !this.mUseCap) &&
				right > 1) {
				for (int i = 0; i < right; i++) {
					int nextMark = mark + pm.m_pointSign;
					if (!this.DetectXy(pm, left, 1, mark)) {
						pm.m_currentPoint = nextMark;
						return false;
					}
					left++;
					mark = nextMark;
				}
				return true;
			}

			if (this.mUseCap) {
				// An OutOfMemoryException from the drawing calls is swallowed, and the code goes
				// on to the hit check below.
				try {
					// The area shape is the curve followed by lines down to the zero line at the
					// last point, back along it to the first point, and up again.
					if (pm.m_attributesThis.gallery == Gallery.CurveArea) {
						Point[] pts = new Point[4];
						GraphicsPath path = new GraphicsPath();
						if (right > 1 || right < this.mPoints.Length)
							path.AddCurve(this.mPoints, left, right, this.mTension);
						else
							path.AddLine(this.mPoints[left], this.mPoints[left + right]);
						pts[0] = this.mPoints[left + right];
						pts[1] = new Point(this.mPoints[left + right].X, pm.m_xyZero);
						pts[2] = new Point(this.mPoints[left].X, pm.m_xyZero);
						pts[3] = this.mPoints[left];
						path.AddLines(pts);

						pm.m_gx.FillPath(pm.m_brushFill, path);
						pm.m_gx.DrawPath(pm.m_penBorder, path);
						path.Dispose();

						if (pm.IsFlag(AttributesFlags.InternalBorder)) {
							for (int i = left; i < left + right; i++)
								pm.m_gx.DrawLine(pm.m_penBorder, this.mPoints[i].X, this.mPoints[i].Y, this.mPoints[i].X, pm.m_xyZero);
						}
					} else if (this.mUseJoin) {
						GraphicsPath borders = new GraphicsPath();
						borders.AddCurve(this.mPoints, left, right, mTension);
						pm.m_gx.DrawPath(pm.m_penBorder, borders);
						borders.Dispose();
					} else {
						pm.m_gx.DrawCurve(pm.m_penBorder, this.mPoints, left, right, mTension);
					}
				} catch (OutOfMemoryException) {
				}
			} else {
				// Without native curves, each segment is drawn by DrawLine from the spline in mA,
				// mB and mC.
				for (int i = 0; i < right; i++, left++)
					this.DrawLine(pm, left, i, right, this.mPoints[left].X, this.mPoints[left].Y, this.mPoints[left + 1].X, this.mPoints[left + 1].Y);
			}

			if (!pm.m_bDetecting || !pm.DetectCheck())
				return true;

			// Data index of the last point in the range; direction comes from m_pointSign, so for
			// mark 5, rightMax 3 and sign -1 it is 2.
			int lastCurPoint = mark + rightMax * pm.m_pointSign;
			if (pm.m_pointSign > 0)
				pm.m_currentPoint = mark;
			else
				pm.m_currentPoint = lastCurPoint;
			if ((pm.m_flags & PaintMarkFlags.UseXData) != 0 || right == 1)
				return false;

			// For Y-only data spanning several segments, the hit point is taken from the detected
			// pixel x through the X axis, then clamped into the range's lowest to highest data
			// index.
			pm.m_currentPoint = (int) pm.m_axisX.PixelToValue(pm.m_xDetect) - 1;
			if (mark > lastCurPoint)
				ChartUtil.Swap(ref mark, ref lastCurPoint);
			pm.m_currentPoint = 
				Math.Max(pm.m_currentPoint, mark);
			pm.m_currentPoint = 
				Math.Min(pm.m_currentPoint, lastCurPoint);
			return false;
		}

		/// <summary>
		/// Walks outward from data index left in steps of m_pointSign times increment, skipping
		/// nulls and stopping at the data bounds. It fills up to mSidesN slots past index with
		/// pixel positions and returns how many it filled.
		/// </summary>
		private int DetectedPointsCount(PaintMarkBase pm, int left, int index, int increment) {
			int n = 0;
			while (n < this.mSidesN) {
				left += increment * pm.m_pointSign;
				if (left < 0 || 
					left >= pm.m_scaleInfo.m_pointCount)
					break;
				double value = pm.m_scaleInfo.m_data.Y[pm.m_currentSeries, left];
				if(DataValues.IsNull(value))
					continue;
				index += increment;
				this.mPoints[index].Y = pm.m_axisY.ValueToPixel(pm.m_scaleInfo, value);
				this.mPoints[index].X = pm.GetMarkerPos(pm.m_currentSeries, left, out value);
				n++;
			}
			return n;
		}

		/// <summary>
		/// A run with at most one stored point has no segment, so nothing is recorded and false is
		/// returned.
		/// </summary>
		private bool IsPainting(PaintMarkBase pm, bool just) {
			if (Math.Abs(this.mMarkerCount - this.mBordersOffset) <= 1)
				return false;

			int mFlags = just ? 1 : 0;
			this.mBorders.Add(mFlags);
			this.mBorders.Add(this.mFirst);
			this.mBorders.Add(this.mBordersOffset);
			this.mBorders.Add(this.mMarkerCount);
			return true;
		}

		/// <summary>
		/// Pads both ends so the curve's ends bend toward the neighbouring data. For example, if
		/// only one point exists before the first, slot 1 gets it, firstCount is 1 and slot 0
		/// copies slot 1.
		/// </summary>
		private void TransferData(PaintMarkBase pm) {
			int from = this.mSidesN;
			int firstCount = this.DetectedPointsCount(pm, pm.m_firstPoint, this.mSidesN, -1);
			int i = from - firstCount;
			Point point = this.mPoints[i];
			for (i--; i >= 0; i--)
				this.mPoints[i] = point;

			int lastCount = this.DetectedPointsCount(pm, pm.m_lastPoint, this.mLast, 1);
			i = this.mLast + lastCount;
			if (i < this.mPoints.Length) {
				point = this.mPoints[i];
				for (i++; i < this.mPoints.Length; i++)
					this.mPoints[i] = point;
			}

			// The spline is solved over the stored points plus their padding; native curves do not
			// need it.
			if (!this.mUseCap)
				this.CalculateV(from - firstCount, this.mLast + lastCount);

			this.mBordersArray = (int[])this.mBorders.ToArray(typeof(int));
		}

		/// <summary>
		/// Draws the records between offsets mPointX and mPointY of mBordersArray, clipped to
		/// m_regionClip when it is set. A run of n slots gives n-1 segments, and the loop stops
		/// early on a hit.
		/// </summary>
		private void TransferData(PaintMarkBase pm, int mPointX, int mPointY) {
			if (pm.m_regionClip != null)
				pm.m_gx.Clip = pm.m_regionClip;
			mPointY = Math.Min(this.mBordersArray.Length, mPointY);
			while (mPointX < mPointY) {
				mPointX++;
				int mY = this.mBordersArray[mPointX++];
				int mX = this.mBordersArray[mPointX++];
				int endSlot = this.mBordersArray[mPointX++];
				int count = Math.Abs(endSlot - mX) - 1;
				if (count < 1)
					continue;
				if (!this.DetectXy(pm, mX, count, mY))
					break;
			}
			if (pm.m_regionClip != null)
				pm.m_gx.Clip = pm.m_regionFull;
		}

		/// <summary>
		/// Returns b³−b; for b 0.5 that is 0.125−0.5 = −0.375.
		/// </summary>
		private static double GetDiscriminant(double bias) {
			return bias * bias * bias - bias;
		}

		/// <summary>
		/// Evaluates the cubic spline at pixel x inside the segment from slot left to left+1. The
		/// result is the straight-line value plus h²/6 times the weighted second-derivative terms,
		/// where h is the segment width.
		/// </summary>
		private int GetPointY(int x, int left) {
			int pY=0;

			double lineSize = this.GetA(left);
			double y;
			// A zero-width segment is treated as width 1 to avoid dividing by zero.
			if (lineSize == 0) lineSize = 1;

			double bias = (x -this.mPoints[left].X) / lineSize;
			double linearY = (bias * this.mPoints[left + 1].Y) + ((1 - bias) * this.mPoints[left].Y);

			y = (this.GetA(left) * this.GetA(left) * ((Curve.GetDiscriminant(bias) * this.mC[left + 1]) + (Curve.GetDiscriminant(1 - bias) * this.mC[left]))) / (double)6;
			pY=(int) (linearY+y);

			return pY;
		}

		private double GetA(int index)
		{
			return this.mPoints[index + 1].X - this.mPoints[index].X;
		}

		/// <summary>
		/// Solves the tridiagonal system for the natural spline's second derivatives over slots
		/// from through count. count is the last slot, not a length.
		/// </summary>
		private void CalculateV(int from, int count){
			int i;
			for (i = from + 1; i < count; i++) {
				this.mA[i] = 2 * (this.mPoints[i + 1].X - this.mPoints[i - 1].X);
				if (this.mA[i] == 0)
					this.mA[i] = 1;
			}

			for (i = from + 1; i < count; i++) {
				double nextSize = this.GetA(i);
				if (nextSize == 0)
					nextSize = 1;
				double prevSize = this.GetA(i - 1);
				if (prevSize == 0)
					prevSize = 1;
				this.mB[i] = 6 * ((this.mPoints[i + 1].Y - this.mPoints[i].Y) / nextSize - (this.mPoints[i].Y - this.mPoints[i - 1].Y) / prevSize);
			}

			// Natural end conditions: the second derivative is zero at both end slots.
			this.mC[from] = 0;

			this.mC[count] = 0;

			// Forward elimination and then back substitution of the Thomas algorithm fill mC from
			// the end toward from.
			for (i = from + 1; i < count - 1; i++)
			{
				this.mB[i + 1] -= this.mB[i] * this.GetA(i) / this.mA[i];
				this.mA[i + 1] -= this.GetA(i) * this.GetA(i) / this.mA[i];
			}

			int j = count - 1;
			while(j>from){
				this.mC[j] = (this.mB[j] - (this.GetA(j) * this.mC[j + 1])) / this.mA[j];
				j--;
			}
		}

		/// <summary>
		/// Draws one computed-spline segment, in 2D pixel column by pixel column or in 3D as
		/// trapezoids 6 pixels wide. segment and count mark the range's last segment, which alone
		/// may get a side face.
		/// </summary>
		private void DrawLine(PaintMarkBase pm, int index, int segment, int count, int x1, int y1, int x2, int y2)
		{
			int xSign = pm.m_scaleInfo.m_xSign;
			// Multiplying by m_xSign flips the comparisons on a reversed axis, so segments wholly
			// left or right of the plot are skipped.
			if (x1 * xSign < pm.m_minXPix * xSign && x2 * xSign < pm.m_minXPix * xSign)
				return;
			if (x1 * xSign > pm.m_maxXPix * xSign && x2 * xSign > pm.m_maxXPix * xSign)
				return;

			IGraphicsEx gx = pm.m_gx;
			int x;
			int y = 0;

			if (!pm.IsFlag(AttributesFlags.Show3D)) {
				if (x1 > x2)
					ChartUtil.Swap(ref x1, ref x2);
				x1 = Math.Max(pm.m_minXPix, x1);
				x2 = Math.Min(pm.m_maxXPix, x2);
				bool prevClipped = true;
				bool clipped = true;
				int prevX = 0;
				int prevY = 0;
				SmoothFlags smooth = gx.Smooth;
				gx.Smooth = SmoothFlags.None;
				for (x = x1; x <= x2; x++) {
					if (x == x1)
						y = y1;
					else if (x == x2)
						y = y2;
					else
						y = this.GetPointY(x, index);

					// Because screen y grows downward, m_minYPix is the lower limit; out-of-range
					// y is pinned to the limits and flagged as clipped.
					if (y > pm.m_minYPix || y < pm.m_maxYPix) {
						y = Math.Min(y, pm.m_minYPix);
						y = Math.Max(y, pm.m_maxYPix);
						clipped = true;
						pm.m_clippedFlags = Outside.Up;
					} else
						clipped = false;

					if (x == x1) {
						prevX = x;
						prevY = y;
					}
					// A step is drawn unless both of its ends are clipped, so nothing is stroked
					// along the plot edge.
					if (!prevClipped || !clipped) {
						gx.DrawLine(pm.m_penBorder, prevX, prevY, x, y);
						prevX = x;
						prevY = y;
					}
					if (pm.m_attributesThis.gallery == Gallery.CurveArea)
						gx.FillRectangle(pm.m_brushFill, x, y, 1, pm.m_xyZero - y);
					prevClipped = clipped;
				}
				gx.Smooth = smooth;

				if (pm.m_attributesThis.gallery == Gallery.CurveArea) {
					gx.DrawLine(pm.m_penBorder, x1, pm.m_xyZero, x2, pm.m_xyZero);
					if (pm.m_currentPoint == pm.m_firstPoint + 1)
						gx.DrawLine(pm.m_penBorder, x1, pm.m_xyZero, x1, y1);
					if (pm.m_currentPoint == pm.m_lastPoint || pm.IsFlag(AttributesFlags.InternalBorder))
						gx.DrawLine(pm.m_penBorder, x - 1, pm.m_xyZero, x - 1, y);
				}
				return;
			}

			IEngine3D engine3D = pm.m_engine3D;
			int zFront = pm.m_p3DMarker.z;
			int zBack = zFront;
			Point3D visible;
			// The z offset goes to the back or the front, depending on whether a point at z -100
			// is visible.
			if (engine3D.IsVisible(0, 0, -100, out visible))
				zBack += pm.m_zWidth;
			else
				zFront += pm.m_zWidth;

			int edgeX = pm.m_bDetecting ? x1 : x2;
			Face sideFace;
			if (x1 > x2) {
				ChartUtil.Swap(ref x1, ref x2);
				ChartUtil.Swap(ref y1, ref y2);
				sideFace = pm.m_bDetecting ? Face.RightBorder : Face.LeftBorder;
			} else
				sideFace = pm.m_bDetecting ? Face.LeftBorder : Face.RightBorder;
			if (segment != count - 1)
				sideFace = Face.None;

			bool area = pm.m_attributesThis.gallery == Gallery.CurveArea;
			Face faces;
			if (!area) {
				faces = Face.Top | Face.Bottom | Face.NoSideBorders;
				sideFace = Face.None;
			} else
				faces = Face.Front | Face.Back | Face.Top | Face.Bottom | Face.NoSideBorders;

			Point3D startPoint = new Point3D();
			Point3D endPoint = new Point3D();
			startPoint.z = zFront;
			endPoint.z = zBack;
			y = y1;
			bool outside = false;
			x = x1;
			while (x < x2) {
				startPoint.x = x;
				startPoint.y = y;
				x += 6;
				x = Math.Min(x, x2);
				endPoint.x = x;
				y = this.GetPointY(x, index);

				if (area) {
					y = Math.Min(y, pm.m_minYPix);
					y = Math.Max(y, pm.m_maxYPix);
					startPoint.y = Math.Min(startPoint.y, pm.m_minYPix);
					startPoint.y = Math.Max(startPoint.y, pm.m_maxYPix);
					endPoint.y = pm.m_xyZero;
					Face face = faces;
					if (startPoint.x == edgeX || endPoint.x == edgeX)
						face |= sideFace;
					Brush clippedBrush = pm.m_clippedFlags != 0 ? pm.m_brushClipped : null;
					engine3D.Trapezoid(gx, startPoint, endPoint, pm.m_brushFill, pm.m_penBorder, clippedBrush, face, Flag3D.None, 0, y - startPoint.y);
					continue;
				}

				endPoint.y = y;
				// For lines, a step that leaves the plot is cut where it crosses m_minYPix or
				// m_maxYPix; a step with no crossing inside its span is skipped and marked
				// outside.
				if (outside || y > pm.m_minYPix || y < pm.m_maxYPix) {
					if (y == startPoint.y)
						continue;
					pm.m_clippedFlags = Outside.Up;
					int crossX = (int)((double)((pm.m_minYPix - startPoint.y) * (x - startPoint.x)) / (double)(y - startPoint.y) + startPoint.x);
					int crossY;
					if (crossX < startPoint.x || crossX > x) {
						crossX = (int)((double)((pm.m_maxYPix - startPoint.y) * (x - startPoint.x)) / (double)(y - startPoint.y) + startPoint.x);
						if (crossX < startPoint.x || crossX > x) {
							outside = true;
							continue;
						}
						crossY = pm.m_maxYPix;
					} else
						crossY = pm.m_minYPix;

					if (!outside) {
						endPoint.x = crossX;
						endPoint.y = crossY;
					} else {
						startPoint.x = crossX;
						startPoint.y = crossY;
					}
					outside = y > pm.m_minYPix || y < pm.m_maxYPix;
				}
				engine3D.Trapezoid(gx, startPoint, endPoint, pm.m_brushFill, pm.m_penBorder, null, faces, Flag3D.None, startPoint.y - endPoint.y, endPoint.y - startPoint.y);
			}

			// Slot 2 holds the first stored point when mSidesN is 2, so the left edge of the area
			// is drawn there, or on every segment with InternalBorder.
			if (area && (pm.IsFlag(AttributesFlags.InternalBorder) || index == 2)) {
				engine3D.MoveTo3D(gx, x1, pm.m_xyZero, zFront);
				engine3D.LineTo3D(gx, pm.m_penBorder, x1, y1, zFront);
				engine3D.LineTo3D(gx, pm.m_penBorder, x1, y1, zBack);
			}
		}

		#endregion

		/// <summary>
		/// Asks the host for a layout and reclip repaint after a property change.
		/// </summary>
		private void Invalidate()
		{
			if (Ambient != null)
				Ambient.Repaint((RepaintFlags) (RepaintFlags.Layout | RepaintFlags.Reclip));
		}

		public override string ToString()
		{
			if(this.mDesignString != null)
				return this.mDesignString;
			return "Curve";
		}

		[SfxDescription("Curve.Native")]
		[NotifyParentProperty(true)]
		[DefaultValue(true)]
		public bool Native {
			get {
				return this.mNative;
			}
			set {
				this.mNative = value;
				this.Invalidate();
			}
		}

		[DefaultValue(0.5f)]
		[SfxDescription("Curve.Tension")]
		[NotifyParentProperty(true)]
		public float Tension {
			get {
				return this.mTension;
			}
			set {
				this.mTension = value;
				this.Invalidate();
			}
		}
	}
}
