using System;
using System.Drawing;

namespace DravoTec.WinForms
{
	/// <summary>
	/// Geometry and angle helpers.
	/// </summary>
	internal class GeometryMath
	{
		/// <summary>
		/// Tolerance used to absorb floating point error when rounding.
		/// </summary>
		public const double Epsilon = 1.0E-13;

		private GeometryMath()
		{
		}

		/// <summary>
		/// Calculates the lower bounding integer (floor function), tolerating floating point error.
		/// </summary>
		/// <param name="x">double value to be rounded.</param>
		/// <returns>double value representing the lower bound of the floating point operand.</returns>
		public static double FloorTolerant(double x) 
		{
			// The small bias makes values a hair under an integer floor to that integer. For
			// example, 2.9999999999999996 gives 3.
			return Math.Floor(x + 1E-13);
		}

		/// <summary>
		/// Calculates the upper bounding integer (ceiling function), tolerating floating point error.
		/// </summary>
		/// <param name="x">double value to be rounded.</param>
		/// <returns>double value representing the upper bound of the floating point operand.</returns>
		public static double CeilingTolerant(double x) 
		{
			// The small bias makes values a hair over an integer ceiling to that integer. For
			// example, 3.0000000000000004 gives 3.
			return Math.Ceiling(x - 1E-13);
		}

		/// <summary>
		/// Converts angular degrees to radians.
		/// </summary>
		/// <param name="a">Angle in degrees.</param>
		/// <returns>Angle in radians.</returns>
		public static double DegreesToRadians(double a)
		{
			return a * Math.PI / 180;
		}

		/// <summary>
		/// Converts angular radians to degrees.
		/// </summary>
		/// <param name="r">Angle in radians.</param>
		/// <returns>Angle in degrees.</returns>
		public static double RadiansToDegrees(double r) 
		{
			return (r * 180) / Math.PI;
		}

		/// <summary>
		/// Calculates the difference between the ellipse radius in the direction of a point
		/// and the distance of that point from the ellipse center.
		/// </summary>
		/// <param name="X_">X coordinate of the point.</param>
		/// <param name="Y_">Y coordinate of the point.</param>
		/// <param name="Center_X">X coordinate of the ellipse center.</param>
		/// <param name="Center_Y">Y coordinate of the ellipse center.</param>
		/// <param name="Size_Half_Width1">Horizontal half axis of the ellipse.</param>
		/// <param name="Size_Half_Width2">Vertical half axis of the ellipse.</param>
		/// <returns>Radius minus distance; negative when the point lies outside the ellipse.</returns>
		public static double GetEllipseRadiusDelta(int X_, int Y_, int Center_X, int Center_Y, int Size_Half_Width1, int Size_Half_Width2)
		{
			double r, d, ASin, ACos, A1_2, B1_2;
			// translate
			X_ -= Center_X;
			Y_ -= Center_Y;
			// On either axis the tangent is zero or undefined, so the half axis along that axis
			// minus the distance is returned instead. At the center itself (0,0) the larger half
			// axis is returned.
			if (X_ == 0 || Y_ == 0)
				return X_ == 0 && Y_ == 0 ? Math.Max(Size_Half_Width1, Size_Half_Width2) : (X_ == 0 ? Size_Half_Width2 - Math.Abs(Y_) : Size_Half_Width1 - Math.Abs(X_));
			// Atan gives an angle in (-90, 90) degrees, which loses the quadrant. The radius
			// formula only uses squared sine and cosine, so the quadrant does not change the
			// result.
			r = Math.Atan((double)Y_ / (double)X_);
			// sine and cosine of angle
			ASin = Math.Sin(r);
			ACos = Math.Cos(r);
			// alpha and beta square
			A1_2 = (double)Size_Half_Width1 * (double)Size_Half_Width1;
			B1_2 = (double)Size_Half_Width2 * (double)Size_Half_Width2;
			// Calculate radius for angle
			d = Math.Sqrt(A1_2 * B1_2 / (A1_2 * ASin * ASin + B1_2 * ACos * ACos));
			// Distance from the translated point to the center; the ellipse radius in that
			// direction minus this distance is positive inside the ellipse and negative outside.
			return d - Math.Sqrt((double)(X_ * X_ + Y_ * Y_));
		}

		/// <summary>
		/// Moves a rectangle along an angle by half the smallest distance its corners have to the
		/// edge of the ellipse inscribed in another rectangle.
		/// </summary>
		/// <param name="r">a rectangle that can move.</param>
		/// <param name="r2">a rectangle that defines the ellipse limit.</param>
		/// <param name="a">the angle in radians along which the rectangle is moved.</param>
		/// <returns>true if all corners of r lie inside the ellipse and r was moved, false otherwise.</returns>
		public static bool TryOffsetRectangleAlongAngle(ref Rectangle r, ref Rectangle r2, double a) 
		{
			double d1, d2;
			// calculate outer rectangle center and dimensions
			int W = r2.Width / 2,
				H = r2.Height / 2,
				Wo = ( r2.X + r2.Right ) / 2,
				Ph = ( r2.Y + r2.Bottom ) / 2;
			// find the smallest distance from the corner points
			d1 = GetEllipseRadiusDelta( r.Right,r.Y, Wo,Ph, W,H);
			// Every corner is tested, and any corner outside the ellipse stops the move before r
			// is changed.
			if ( d1 < 0 )
				return false;
			d2 = GetEllipseRadiusDelta( r.Right,r.Bottom, Wo,Ph, W,H);
			if ( d2 < 0 )
				return false;
			if ( d2 < d1 ) d1 = d2;
			d2 = GetEllipseRadiusDelta( r.X,r.Bottom, Wo,Ph, W,H);
			if ( d2 < 0 )
				return false;
			if ( d2 < d1 ) d1 = d2;
			d2 = GetEllipseRadiusDelta( r.X,r.Y, Wo,Ph, W,H);
			if ( d2 < 0 )
				return false;
			if ( d2 < d1 ) d1 = d2;
			// move rectangle
			r.X += (int)((d1 * Math.Cos(a))/ 2);
			r.Y += (int)((d1 * Math.Sin(a))/ 2);
			return true;
		}

		/// <summary>
		/// Normalizes an angle in degrees into the range [0, 360).
		/// </summary>
		/// <param name="a">The value to normalize.</param>
		public static void NormalizeAngle(ref double a)
		{
			// Each loop step moves the angle by one turn, so very large inputs take many
			// iterations.
			while (a >= 360)
				a = a - 360;
			while (a < 0)
				a = a + 360;
		}

		/// <summary>
		/// Normalizes an angle in degrees into the range [0, 360).
		/// </summary>
		/// <param name="a">The value to normalize.</param>
		public static void NormalizeAngle(ref short a)
		{
			// Adding 360 to a short near its minimum stays within range, since the result is at
			// most -32768 + 360.
			while (a >= 360)
				a = (short)(a - 360);
			while (a < 0)
				a = (short)(a + 360);
		}

		/// <summary>
		/// Normalizes an angle in degrees into the range [0, 360).
		/// </summary>
		/// <param name="a">The value to normalize.</param>
		public static void NormalizeAngle(ref int a)
		{
			while (a >= 360)
				a = a - 360;
			while (a < 0)
				a = a + 360;
		}

		/// <summary>
		/// Converts an angle into the angle of the matching point on an ellipse of the given size.
		/// When width and height are nearly equal the angle is returned unchanged.
		/// </summary>
		/// <param name="a">Angle in degrees.</param>
		/// <param name="wd">Horizontal half axis of the ellipse.</param>
		/// <param name="ht">Vertical half axis of the ellipse.</param>
		/// <returns>Angle in degrees of the point on the ellipse.</returns>
		public static double ConvertEllipticalAngle(double a, int wd, int ht) 
		{
			double xValue, yValue, angle;
			// Ellipses whose axes differ by at most 2 are treated as circles, so the angle needs
			// no conversion.
			if (Math.Abs(wd - ht) <= 2)
				return a;
			GetEllipsePoint(a, wd, ht, 0, 0, out xValue, out yValue);
			angle = GetAngleDegrees(xValue, yValue);
			// Atan2 returns (-180, 180]. A positive input angle whose point lands in the lower
			// half is shifted up by 360 so the result keeps the input's sign. For example, 270
			// degrees maps to -90, which becomes 270.
			if (angle < 0 && a > 0)
				angle += 360;
			return angle;
		}

		/// <summary>
		/// Calculates the angle in degrees of a vector given by its components in the XY plane.
		/// </summary>
		/// <param name="xValue">the x-axis component</param>
		/// <param name="yValue">the y-axis component</param>
		public static double GetAngleDegrees(double xValue, double yValue) {
			return RadiansToDegrees(Math.Atan2(yValue, xValue));
		}

		/// <summary>
		/// Calculates the point on an ellipse at a given angle.
		/// </summary>
		/// <param name="value">Angle in degrees.</param>
		/// <param name="wd1">Horizontal half axis of the ellipse.</param>
		/// <param name="ht1">Vertical half axis of the ellipse.</param>
		/// <param name="wd2">X coordinate of the ellipse center.</param>
		/// <param name="ht2">Y coordinate of the ellipse center.</param>
		/// <param name="xValue">X coordinate of the point.</param>
		/// <param name="yValue">Y coordinate of the point.</param>
		public static void GetEllipsePoint(double value, int wd1, int ht1, int wd2, int ht2, out double xValue, out double yValue) {
			double rAngle;
			double cosA;
			double sinA;

			rAngle = DegreesToRadians(value);
			sinA = System.Math.Sin(rAngle);
			cosA = System.Math.Cos(rAngle);
			// Sine and cosine of the same finite angle cannot both be exactly zero. This branch
			// only falls back to the angle-0 direction if that ever happens.
			if (sinA == 0 && cosA == 0) 
			{
				sinA = 0;
				cosA = 1;
			}
			yValue = ht2 + ht1 * sinA;
			xValue = wd2 + wd1 * cosA;
		}

		/// <summary>
		/// Calculates the point on an ellipse at a given angle, rounded to integer coordinates.
		/// </summary>
		/// <param name="value">Angle in degrees.</param>
		/// <param name="wd1">Horizontal half axis of the ellipse.</param>
		/// <param name="ht1">Vertical half axis of the ellipse.</param>
		/// <param name="wd2">X coordinate of the ellipse center.</param>
		/// <param name="ht2">Y coordinate of the ellipse center.</param>
		/// <param name="xValue">X coordinate of the point.</param>
		/// <param name="yValue">Y coordinate of the point.</param>
		public static void GetEllipsePointRounded(double value, int wd1, int ht1, int wd2, int ht2, out int xValue, out int yValue) {
			double f1; double f2; 
			GetEllipsePoint(value,wd1,ht1,wd2,ht2, out f1,out f2); 
			// Floor(v + 0.5) rounds halves upward, including for negatives: -2.5 becomes -2.
			// Math.Round would use banker's rounding and give 2 for 2.5.
			yValue = (int)Math.Floor(f2 + 0.5);
			xValue = (int)Math.Floor(f1 + 0.5);
		}

		/// <summary>
		/// Calculates the rotation correction of an angle on an ellipse, using the tangent
		/// direction at the matching point. When width and height are nearly equal the angle is returned unchanged.
		/// </summary>
		/// <param name="a">Angle in degrees.</param>
		/// <param name="wd">Horizontal half axis of the ellipse.</param>
		/// <param name="ht">Vertical half axis of the ellipse.</param>
		/// <param name="i">When true the angle is always turned by 180 degrees.</param>
		public static double AdjustAngleForRotation(double a, double wd, double ht, bool i) 
		{
			double x, y;
			double yRAngle, t, sin, cos;

			if (Math.Abs(wd - ht) <= 2)
				return a;
			yRAngle = DegreesToRadians(a);
			// Tan is infinite near ±90 degrees, but Atan2 still returns a finite angle. The point
			// at angle t + a lies on the ellipse in its polar form.
			t = Math.Atan2(-(ht * ht * Math.Tan(yRAngle)), wd * wd);
			sin = Math.Sin(t);
			cos = Math.Cos(t);
			x = wd * ht * Math.Cos(t + yRAngle) / Math.Sqrt(wd * wd * sin * sin + ht * ht * cos * cos);
			y = wd * ht * Math.Sin(t + yRAngle) / Math.Sqrt(wd * wd * sin * sin + ht * ht * cos * cos);
			// Input angles in [-270, -90) are turned by 180 degrees, and so is every angle when i
			// is true, so that the correction is measured on the other side of the ellipse.
			if (i || (a < -90 && a >= -270))
				a -= 180;
			return a - GetAngleDegrees(x, y);
		}

		/// <summary>
		/// Calculates two integers close to the square root of a number whose product holds it.
		/// </summary>
		/// <param name="count">Number of items to distribute.</param>
		/// <param name="M">Floor of the square root.</param>
		/// <param name="P">Ceiling of the square root, increased by one when the product is too small.</param>
		public static void GetFloorAndCeilingSqrt(int count, out int M, out int P) 
		{
			double D;
			D = Math.Sqrt(count);
			M = (int)Math.Floor(D);
			P = (int)Math.Ceiling(D);
			// Floor times ceiling can be smaller than count. For count=7, floor and ceiling of the
			// root are 2 and 3, whose product 6 is too small, so P becomes 4. For a perfect square
			// such as 9, M = P = 3. For count=0 the result is 0 and 0.
			if (M * P < count)
				++P;
		}

		#region GetDistance : calculates the distance amongst two points

		/// <summary>
		/// Calculates the distance amongst two points.
		/// </summary>
		/// <param name="p0">The first point</param>
		/// <param name="p1">The second point</param>
		/// <returns>The straight line distance</returns>
		public static double GetDistance(Point p0, Point p1)
		{
			// The products are computed in int before widening to double, so coordinate
			// differences above about 46340 overflow.
			return Math.Sqrt((p0.X - p1.X)*(p0.X-p1.X)+
				(p0.Y - p1.Y)*(p0.Y - p1.Y));
		}
		#endregion
	}
}
