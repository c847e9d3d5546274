/*
 * Builds date axis ticks and labels, treating axis values as days. CalculateDateStep snaps a raw
 * step to a calendar-friendly size. GetDateLabelValue classifies the increment as a year, month,
 * quarter, half-month or week stride, picks the label formats and places the first label;
 * GetDateTickValue then advances each tick through AddDateStep. The stride flags, dateFormat,
 * yearFormat and lastYear are set by GetDateLabelValue, so it must run before the tick and
 * FormatDate calls of each pass.
 */
namespace DravoTec.WinForms
{
	using System;
	using System.Globalization;

	internal class DateAxisScale : AxisScaleBase, IAxisScale
	{
		private bool alignToMonthEnd;
		private bool stepMonths;
		private bool stepYears;
		private bool stepHalfMonths;
		private bool stepWeeks;
		private bool stepQuarters;
		private int lastYear;
		private string dateFormat;
		private string yearFormat;

		public DateAxisScale(Axis A, IDataArray data, int index) : base(A, data, index) {}

		public void AdjustRange(ref double Min,ref double Max)
		{
		}

		/// <summary>
		/// Incr is not read. Steps over a year round up to whole years, with one minor year per ten
		/// started years: Step 800 gives 3 years, so Step 1095 and MinorStep 365.
		/// </summary>
		public void CalculateDateStep(double Incr,ref double Step,ref double MinorStep)
		{
			// over a year: whole years
			if(Step>365.0) {
				double years=Math.Ceiling(Step/365.0);
				Step=years*365.0;
				MinorStep=Math.Ceiling(years/10.0)*365.0;
				return;
			}

			double nuIncr=0.0;
			double nuIncrMinor=0.0;
			AxisFormat fmt=ax.LabelsFormat.Format;

			if(fmt!=AxisFormat.Time && fmt!=AxisFormat.DateTime && Step<1.0) {
				// without time shown a day is the smallest step
				Step=1.0;
			}
			else {
				// Rows run from large to small thresholds and the first one Step exceeds wins:
				// Step 20 hits {14,30,7}, giving 30 with 7-day minor steps; Step exactly 30 also
				// lands there because the test is strict.
				for(int i=0;i<steps.GetUpperBound(0)+1;++i) {
					if(Step>steps[i,0]) { // into this range
						nuIncr=steps[i,1];
						nuIncrMinor=steps[i,2];
						break;
					}
				}
			}

			// Reached when Step was forced to one day or is below every threshold; Step is kept
			// and the minor step equals it.
			if(nuIncr==0.0) {
				MinorStep=Step;
				return;
			}

			Step=nuIncr;
			if((ax.Style & AxisStyles.AutoMinorStep)!=0)
				MinorStep=nuIncrMinor;
			else
				MinorStep=0.0;
		}

		public double GetDateLabelValue(double min,double max,double origin,ref bool inc2)
		{
			bool center=false;
			computeSpan();
			increment=Math.Abs(origin);
			min=computeMin(min,max);

			stepQuarters=alignToMonthEnd=stepWeeks=stepHalfMonths=stepYears=stepMonths=false;
			lastYear=-1;

			if(increment>=365.0) {
				stepYears=true;
				center=increment<730.0;
			}
			else {
				// The cast applies to increment before the division, so only exact multiples of 30
				// are month strides: 90 gives quarters, 45 gives none of the modes.
				int months=(int)increment/30;
				if(months*30==increment) {
					stepMonths=true;
					if(months==3) {
						stepQuarters=true;
						center=true;
					}
					else center=(months==1);
				}
				else if(increment==15.0) stepHalfMonths=true;
				else if(increment==7.0) stepWeeks=true;
			}

			dateFormat=yearFormat=null;
			// With AutoFirstLabel off the formats stay null, so FormatDate prints plain numbers
			// and the first label offset is 0.
			if((ax.Style & AxisStyles.AutoFirstLabel)==0) return 0;

			if((ax.Style & AxisStyles.AutoCenter)!=0 && center) inc2=true;
			alignToMonthEnd=true;

			if(inc2) {
				dateFormat=ax.LabelsFormat.CustomFormat;
				yearFormat=null;

				// is there a custom format?
				if(!string.IsNullOrEmpty(dateFormat)) {
					// Segments are separated by ';': 0 for other strides, 1 for months, 2 for the
					// year suffix, 3 for quarters, 4 for years; a missing one falls back to the
					// defaults below.
					string[] spl=dateFormat.Split(';');
					if(stepMonths) {
						if(stepQuarters) dateFormat=(spl.Length<4)?null:spl[3];
						else dateFormat=(spl.Length<2)?null:spl[1];
						yearFormat=(spl.Length<3)?null:spl[2];
					}
					else if(stepYears) dateFormat=(spl.Length<5)?null:spl[4];
					else dateFormat=spl[0];
				}

				if(yearFormat==null) yearFormat=" `yy";

				if(dateFormat==null || dateFormat.Length==0) {
					if(stepMonths) {
						if(stepQuarters) dateFormat="Q{q}";
						else dateFormat=(ax.LabelsFormat.Format==AxisFormat.LongDate)?"MMMM":"MMM";
					}
					else if(stepYears) dateFormat="yyyy";
					else dateFormat=null;
				}
			}

			// the first label value needs to end inside the axis range
			DateTime D=ChartUtil.GetDateFromValue(min);
			if(stepMonths) {
				if(stepQuarters) {
					// Moves to the end of the quarter: May gives (5+2)/3*3 = 6, so June 30.
					int month=(D.Month+2)/3*3;
					D=new DateTime(D.Year,month,DateTime.DaysInMonth(D.Year,month));
				}
				else {
					int days=DateTime.DaysInMonth(D.Year,D.Month);
					if(D.Day!=days) D=new DateTime(D.Year,D.Month,days);
				}
			}
			else if(stepHalfMonths) {
				if(D.Day<=15) D=new DateTime(D.Year,D.Month,15);
				else D=new DateTime(D.Year,D.Month,DateTime.DaysInMonth(D.Year,D.Month));
			}
			else if(stepWeeks) {
				// DayOfWeek counts Sunday as 0, so this always lands on a later Sunday, one to
				// seven days ahead.
				D=D.AddDays((double)(7-(int)D.DayOfWeek));
			}
			else if(stepYears) {
				D=new DateTime(D.Year,12,DateTime.DaysInMonth(D.Year,12));
			}
			else {
				D=ChartUtil.GetDateFromValue(Math.Ceiling(min/increment)*increment);
			}

			double val=ChartUtil.GetValueFromDate(D);
			return packLabel(true,val-min,ref val);
		}

		public double GetDateTickValue(double vl,double max,out bool pending,out bool showLabel,ref double next)
		{
			showLabel=true;
			pending=IsLabelPending();

			// Past the end no step is taken; a pending label is still corrected into next and 1 is
			// returned.
			if(vl>=max) {
				if(IsLabelPending()) next=CorrectLabelValue(vl);
				return 1;
			}

			vl=CorrectLabelValue(vl);
			double val=AddDateStep(vl);
			return packLabel(false,val-vl,ref next);
		}

		protected override double AddDateStep(double vl)
		{
			DateTime D=ChartUtil.GetDateFromValue(vl);

			if(stepMonths) {
				// AddMonths clips to the target month's length, so Feb 28 plus one month is Mar
				// 28; the alignment pushes it to Mar 31.
				D=D.AddMonths((int)(increment/30.0));
				if(alignToMonthEnd) {
					int days=DateTime.DaysInMonth(D.Year,D.Month);
					if(D.Day<days) D=D.AddDays((double)(days-D.Day));
				}
			}
			else if(stepYears) {
				D=D.AddYears((int)(increment/365.0));
			}
			else if(stepHalfMonths) {
				// Ticks alternate between the 15th and the month end: Jan 10 goes to Jan 15, Jan
				// 20 to Jan 31, Jan 31 to Feb 15, built from the 15th so the day always exists.
				int days=DateTime.DaysInMonth(D.Year,D.Month);
				if(D.Day<15) D=new DateTime(D.Year,D.Month,15);
				else if(D.Day!=days) D=new DateTime(D.Year,D.Month,days);
				else {
					D=new DateTime(D.Year,D.Month,15);
					D=D.AddMonths(1);
				}
			}
			else {
				return vl+increment;
			}

			return ChartUtil.GetValueFromDate(D);
		}

		public string FormatDate(double val,ValueFormat fmt)
		{
			if(dateFormat==null) return fmt.FormatNumber(val);

			DateTime D=ChartUtil.GetDateFromValue(val);
			int year=D.Year;
			CultureInfo culture=fmt.Culture;

			string format;
			if(stepQuarters) {
				int quarter=(D.Month-1)/3+1;
				format=dateFormat.Replace("{q}",quarter.ToString(culture));
			}
			else format=dateFormat;

			// show the year only when it changes
			if(stepMonths && lastYear!=year) {
				// GetDateLabelValue resets lastYear to -1, so the first month label of a pass
				// always carries the year suffix.
				lastYear=year;
				return D.ToString(format+yearFormat,culture);
			}
			return D.ToString(format,culture);
		}

		// each row holds:
		// 1)	the condition to be tested (range)
		// 2)	the step to use in this range
		// 3)	the minor step relative to this step
		private static double[,] steps=new double[,] {
			{180,365,30},
			{90,180,30},
			{60,90,30},
			{30,60,15},
			{14,30,7},
			{7,15,7},
			{1,7,1},
			{0.5,1,1},
			{0.25,0.5,1.0/24.0},
			{0.125,0.25,1.0/24.0},
			{1.0/12.0,0.125,1.0/24.0},
			{1.0/24.0,1.0/12.0,1.0/24.0},
			{1.0/48.0,1.0/24.0,1.0/96.0},
			{1.0/96.0,1.0/48.0,1.0/288.0},
			{1.0/144.0,1.0/96.0,1.0/288.0},
			{1.0/288.0,1.0/144.0,1.0/288.0},
			{1.0/1440.0,1.0/288.0,1.0/1440.0},
			{1.0/2880.0,1.0/1440.0,1.0/5760.0},
			{1.0/5760.0,1.0/2880.0,1.0/17280.0},
			{1.0/8640.0,1.0/5760.0,1.0/17280.0},
			{1.0/17280.0,1.0/8640.0,1.0/17280.0},
			{1.0/86400.0,1.0/17280.0,1.0/86400.0},
			{1.0/172800.0,1.0/86400.0,1.0/86400.0}
		};
	}
}
