namespace DravoTec.WinForms
{
	/// <summary>
	/// Predefined compact formulas handlers.
	/// </summary>
	public sealed class CompactFormulas
	{
		/// <summary>
		/// Private so the class is never instantiated; the formulas are reached only through the
		/// static properties.
		/// </summary>
		CompactFormulas()
		{
		}

		/// <summary>
		/// Scans data[axis, start..end] with both ends inclusive. If start is greater than end, the
		/// loop never runs and positive infinity is returned.
		/// </summary>
		static double ComputeMin(IDataArray data, int axis, int start, int end)
		{
			var res = double.PositiveInfinity;
			for(int i = start; i <= end; i++)
			{
				var v = data[axis, i];
				if(v < res)
					res = v;
			}

			return res;
		}

		/// <summary>
		/// Both ends are inclusive. On an empty range (start greater than end), negative infinity
		/// is returned.
		/// </summary>
		static double ComputeMax(IDataArray data, int axis, int start, int end)
		{
            var res = double.NegativeInfinity;
			for(int i = start; i <= end; i++)
			{
				var v = data[axis, i];
				if(v > res)
					res = v;
			}

			return res;
		}

		/// <summary>
		/// The divisor counts inclusive elements, so start 4 and end 7 divide the sum by 4. When
		/// end equals start - 1, this is 0.0 / 0, which gives NaN.
		/// </summary>
		static double ComputeAverage(IDataArray data, int axis, int start, int end)
		{
			var res = 0.0;
			for(int i = start; i <= end; i++)
				res += data[axis, i];

			return res / (end - start + 1);
		}

		static double PickFirst(IDataArray data, int axis, int start, int end)
		{
			return data[axis, start];
		}

		static double PickLast(IDataArray data, int axis, int start, int end)
		{
			return data[axis, end];
		}

		/// <summary>
		/// Axis 0 takes the minimum, axis 2 takes the maximum, and every other axis, including 1,
		/// takes the last value in the range.
		/// </summary>
		static double ComputeHiLowClose(IDataArray data, int axis, int start, int end)
		{
			switch(axis)
			{
				case 0:
					return ComputeMin(data, axis, start, end);
				case 2:
					return ComputeMax(data, axis, start, end);
				default:
					return PickLast(data, axis, start, end);
			}
		}

		/// <summary>
		/// Axis 1 takes the first value, 0 the minimum, 3 the maximum and 2 the last. Any other
		/// axis falls back to the last value.
		/// </summary>
		static double ComputeOpenHiLowClose(IDataArray data, int axis, int start, int end)
		{
			switch(axis)
			{
				case 1:
					return PickFirst(data, axis, start, end);
				case 0:
					return ComputeMin(data, axis, start, end);
				case 3:
					return ComputeMax(data, axis, start, end);
				case 2:
					return PickLast(data, axis, start, end);
				
				default:
					return PickLast(data, axis, start, end);
			}
		}

		/// <summary>
		/// Computes the minimum value of the data for compacting.
		/// </summary>
		public static CompactFormulaHandler Min { get { return new CompactFormulaHandler(ComputeMin);} }
		/// <summary>
		/// Computes the maximum value of the data for compacting.
		/// </summary>
        public static CompactFormulaHandler Max { get { return new CompactFormulaHandler(ComputeMax);} }
		/// <summary>
		/// Computes the average value of the data for compacting.
		/// </summary>
        public static CompactFormulaHandler Average { get { return new CompactFormulaHandler(ComputeAverage);} }
		/// <summary>
		/// Picks the first value of the data for compacting.
		/// </summary>
        public static CompactFormulaHandler First { get { return new CompactFormulaHandler(PickFirst);} }
		/// <summary>
		/// Picks the last value of the data for compacting.
		/// </summary>
        public static CompactFormulaHandler Last { get {return new CompactFormulaHandler(PickLast);}}
		/// <summary>
		/// Finds the minimum value, max value and last value for a range of data.
		/// </summary>
        public static CompactFormulaHandler HiLowClose { get {return new CompactFormulaHandler(ComputeHiLowClose);}}
		/// <summary>
		/// Finds first value, minimum value, maximum value and last value for a range of data.
		/// </summary>
        public static CompactFormulaHandler OpenHiLowClose { get {return new CompactFormulaHandler(ComputeOpenHiLowClose);}}
	}
}
