/*
 * Computes ranges, steps and label positions for a logarithmic axis. With LogBase 0 the range and
 * step are rounded to powers of ten; otherwise the range snaps to whole powers of LogBase and
 * GetNextLabelPosition multiplies the increment by the base at each decade. GetLabelPosition sets
 * the shared increment before GetNextLabelPosition and AddStep use it.
 */
using System;

namespace DravoTec.WinForms
{
	internal class LogarithmicAxisScale : AxisScaleBase, IAxisScale
	{
		public LogarithmicAxisScale(Axis A, IDataArray data, int index) : base(A, data, index)
		{
		}

		public virtual void AdjustLogRange(ref double Min, ref double Max)
		{
			bool forceZero=(ax.Style & AxisStyles.ForceZero)!=0;
			double logBase=ax.LogBase;

			// RESIZING MIN AND MAX
			// try to find something *nice* to include in the axis (like a power of 10)
			if(logBase==0.0) { // decimal based logs
				if(forceZero) {
					if(Min>0.0) Min=0.0;
					if(Max<0.0) Max=0.0;
				}
				double range=Math.Abs(Max-Min);
				if(range==0.0) return;

				// Rounds outward to multiples of a power of ten, lowering the power until the span
				// is within 1.1 times the range: Min 3, Max 87 give range 84 and power 10, so 0
				// and 90 at once.
				int cpoint=(int)GeometryMath.FloorTolerant(Math.Log10(range));
				double nuMin=Min;
				double nuMax=Max;
				double perc;

				// ok now try to decrease it because of the 'loosing resolution'
				do {
					perc=Math.Pow(10.0,(double)cpoint);
					nuMax=GeometryMath.CeilingTolerant(Max/perc)*perc;
					if(!forceZero) nuMin=GeometryMath.FloorTolerant(Min/perc)*perc;
					cpoint--;
				} while(Math.Abs(nuMax-nuMin)>1.1*range);

				Min=nuMin;
				Max=nuMax;
			}
			else {
				// Snaps both ends outward to whole powers of the base, with Min forced to 0 under
				// ForceZero.
				if(forceZero) Min=0.0;
				else Min=Math.Pow(logBase,GeometryMath.FloorTolerant(ax.ToLogValue(Min)));
				Max=Math.Pow(logBase,GeometryMath.CeilingTolerant(ax.ToLogValue(Max)));
			}
		}

		public virtual void CalculateLabelStep(double Incr,ref double Step,ref double MinorStep)
		{
			AxisFormat fmt=ax.LabelsFormat.Format;
			int decs=_fix_grad(fmt,ax.LabelsFormat.Decimals);

			// With Incr and Step 37 and no decimals: base10 is 1, the step rounds up to 40, the
			// gap 3 stays under 3.7, digit 4 gives a minor step of 10.
			int base10=(int)GeometryMath.FloorTolerant(Math.Log10(Incr)-0.5);
			double perc=Math.Pow(10.0,(double)base10);
			double perc_base=Math.Pow(10.0,(double)decs);

			double nuIncr=GeometryMath.CeilingTolerant(Step/perc)*perc;

			// RESIZING INCREMENT
			// go one order of magnitude down when the rounded step grows too much
			if(nuIncr-Step>0.1*Incr) {
				perc/=10.0;
				if(perc>Math.Pow(10.0,(double)(-decs)))
					nuIncr=GeometryMath.CeilingTolerant(Step/perc)*perc;
			}

			if((ax.Style & AxisStyles.AutoMinorStep)!=0) {
				if(nuIncr>=2.0*Step)
					MinorStep=nuIncr/10.0;
				else {
					int digit=(int)GeometryMath.FloorTolerant(nuIncr/perc);
					// A leading 1 is read as 10 of the next lower power, so 100 gets minor steps
					// of 20.
					if(digit==1) {
						digit=10;
						perc/=10.0;
					}
					if(digit<=5) MinorStep=1.0;
					else if(digit==6 || digit==8 || digit==10) MinorStep=2.0;
					else if(digit==7) MinorStep=7.0;
					else if(digit==9) MinorStep=3.0;
					MinorStep*=perc;
				}
			}
			else
				MinorStep=0.0;

			// RESIZING INCREMENT RELATIVE TO MAX AND MIN
			// let's work on a half base
			if((ax.Style & AxisStyles.AllowHalf)!=0) {
				if(nuIncr>=Step*2.0 && nuIncr>2.0/perc_base) nuIncr/=2.0;
			}

			Step=GeometryMath.CeilingTolerant(nuIncr*perc_base)/perc_base;
			MinorStep=GeometryMath.CeilingTolerant(MinorStep*perc_base)/perc_base;
		}

		public virtual double GetLabelPosition(double min,double max,double origin,ref bool inc2)
		{
			computeSpan();
			increment=Math.Abs(origin);
			min=computeMin(min,max);

			if((ax.Style & AxisStyles.AutoFirstLabel)!=0) {
				if(ax.LogBase!=0) {
					increment*=Math.Pow(ax.LogBase,min-max);
				}
				else {
					double center=Math.Ceiling(min/increment)*increment;
					return packLabel(true,center-min,ref center);
				}
			}
			return 0;
		}

		public virtual double GetNextLabelPosition(double vl,double max,out bool pending,out bool showLabel,ref double next)
		{
			showLabel=true;
			pending=IsLabelPending();
			vl=CorrectLabelValue(vl);
			double logBase=ax.LogBase;

			if(logBase!=0.0) {
				// With base 10 and increment 1 the test is vl+1 > 10.1, so labels 2 to 9 stay
				// hidden unless ShowIntermediateLogLabels is set, and at 10 the increment becomes
				// 10.
				if(vl+increment>increment*logBase+increment/logBase) {
					increment*=logBase;
				}
				else {
					showLabel=(vl==increment) || (ax.Style & AxisStyles.ShowIntermediateLogLabels)!=0;
				}
			}
			return packLabel(false,increment,ref next);
		}

		protected override double AddStep(double vl)
		{
			return vl+increment;
		}

		public virtual string FormatLabel(double val,ValueFormat fmt)
		{
			return fmt.FormatNumber(val);
		}

		private int _fix_grad(AxisFormat fmt,int grad)
		{
			// Percentage keeps two more decimals; Scientific drops one per power of the larger
			// axis end: 4500 gives power 3.
			if(fmt==AxisFormat.Percentage) grad+=2;
			else if(fmt==AxisFormat.Scientific) {
				double mx=Math.Max(Math.Abs(ax.Min),Math.Abs(ax.Max));
				int power=(int)(Math.Ceiling(Math.Log10(mx))-1);
				grad-=power;
			}
			return grad;
		}
	}
}
