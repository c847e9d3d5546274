/*
 * Names one data point by series and point indices. Equality and hashing use only those two values
 * and ignore inBetween. SeriesInternal gives a boxed object that is either the series number or
 * InternalEnum.All.
 */
namespace DravoTec.WinForms.Internal
{
	public sealed class SeriesPointIndex
	{
		public int series;
		public int point;
		public bool inBetween;
		public enum InternalEnum
		{
			All = 0,
		}
		#region Constructors
		public SeriesPointIndex(int series, int point)
		{
			this.series = series;
			this.point = point;
		}
		#endregion
		#region Equals, GetHashCode
		public override bool Equals(object obj)
		{
			SeriesPointIndex sp = obj as SeriesPointIndex;
			return sp != null && sp.series == series && sp.point == point;
		}
		public override int GetHashCode()
		{
			// Series (2, point 5) hashes to 2*65535+5 = 131075. Equal instances always share a
			// hash because only series and point are used.
			return series * 65535 + point;
		}
		#endregion
		/// <summary>
		/// A negative series is returned as InternalEnum.All rather than as the number. A series of
		/// 0 or more is returned as a boxed int.
		/// </summary>
		public object SeriesInternal
		{
			get
			{
				if(series >= 0)
					return series;
				return InternalEnum.All;
			}
		}
	}
}
