/*
 * Builds the tooltip and legend text for one data point by expanding a mask of %-codes against the
 * chart data, series attributes and axis formats. When no mask is passed, BuildLegendText asks the
 * gallery for one or picks a named mask from the string table through LookUpResourceString. That
 * lookup prefers the control's localizedStrings and otherwise uses a resourceSet that is loaded on
 * first use and kept. The static resource helpers instead open the "CfxStrings" set for the
 * current UI culture on every call. CheckLicense turns the checker's status bits into a resource
 * key plus a hex detail string.
 */
#region Imports

using System;
using System.Globalization;
using System.Data;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO.IsolatedStorage;
using System.Resources;
using System.Security;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.Internal;
#endregion

namespace DravoTec.WinForms
{
	/// <summary>
	/// Chart Control for WinForms.
	/// </summary>
	public partial class Chart
	{
	#region Props

		/// <summary>
		/// Retrieves string information about the current state of the chart.
		/// </summary>
		/// <param name="maskString">Mask string that will be processed and included in the returned (processed) string.</param>
		/// <param name="hitType">What to retrieve the information about.</param>
		/// <param name="row">Series requested.</param>
		/// <param name="col">Data point requested.</param>
		/// <param name="flag">See GetInfoStringFlag for more details.</param>
		/// <param name="breakString">String that is put when a newline character is contained in the mask string.</param>
		/// <returns>Requested information on the chart.</returns>
		private string BuildLegendText(string maskString, HitType hitType, int row, int col, GetInfoStringFlag flag, string breakString)
		{
			// Negative row or col are clamped to 0 for data lookups, while %S and %N still print
			// the raw values.
			IData data = chartData; int j = Math.Max(row,0); int ii = Math.Max(col,0);
			SeriesAttributes sa = this.GetSeriesAttributes(j);
			Axis axisX = sa.AxisX, axisY = sa.AxisY;
			ValueFormat formatX = axisX.GetDataFormat(), formatY = axisY.GetDataFormat();
			Gallery gallery = sa.Gallery;
			GalleryProp galleryProp = sa.TypeProp;
			int seriesSize = data.Points;
			// %i output and the "Mask.Ini" choice need both YFrom data and a gallery that accepts
			// initial values.
			bool isIni = data.YFrom.HasData && ((galleryProp & GalleryProp.UseIniValues) != 0);
			int valuesAt = -1;
			bool allUsed = globalAttributes.HasMultiFlag(MultiFlag.Gallery);
			CultureInfo ci = this.Culture;
			string decimalFormat = "N"+formatY.Decimals.ToString(CultureInfo.InvariantCulture);
			bool hasX = data.X.HasData;
			StringBuilder sb = new StringBuilder(128);
			if(maskString == null)
			{
				if((galleryProp & GalleryProp.InfoString) !=0)
				{
					//query this gallery extra series and include in the GetInfoString result
					GalleryAttrFlag galleryGetInfoString = (GalleryAttrFlag)hitType;
					// The hit type, cast to gallery flags, is extended with which data is present,
					// so the gallery can return a mask that fits it.
					if(hasX)
						galleryGetInfoString |= GalleryAttrFlag.XData;
					if(isIni)
						galleryGetInfoString |= GalleryAttrFlag.IniData;
					maskString = (string)sa.GalleryType.GetAttr((int)sa.Gallery, GalleryAttribute.InfoString, (int)galleryGetInfoString, null);
				}
				else
				{
					// The first match wins, so a percentage gallery uses the percentage mask even
					// when X or initial values exist.
					string maskName;
					if((galleryProp & GalleryProp.Percentage) != 0)
						maskName = "Mask.Percentage";
					else if(gallery == Gallery.OpenHighLowClose || gallery == Gallery.Candlestick)
						maskName = "Mask.OHLC";
					else if(gallery == Gallery.HighLowClose)
						maskName = "Mask.HLC";
					else if(isIni)
						maskName = "Mask.Ini";
					else if(hasX)
						maskName = "Mask.XY";
					else if(hitType == HitType.Between)
						maskName = "Mask.Between";
					else
						maskName = "Mask.Default";
					maskString = LookUpResourceString(maskName);	//load correct string from resource file..
				}
			}
			int seriesInScope;
			// If the gallery gives no painted-series count, its required series count sets the
			// size of a series group.
			object oSeriesInScope = sa.GalleryType.GetAttr((int)sa.Gallery, GalleryAttribute.NumSeriesPaint, null, null);
			if(oSeriesInScope != null)
				seriesInScope = (int)oSeriesInScope;
			else
				seriesInScope = sa.RequiredSeries;

			double totalSeries = Chart.Hidden, totalPoint = Chart.Hidden;
			double totalSeriesX, totalSeriesY, totalPointX, totalPointY;
			// Each counter advances on every use of its code, so repeating %v, %x, %i, %l or %k in
			// one mask reads consecutive points starting at col.
			int legendAt = 0, yLegendAt = 0, valueAt = 0, xAt = 0, iniAt = 0;
			int count = maskString.Length;
			int i = 0;
			while(i < count)
			{
				bool skipSeparators = false;
				char smc = maskString[i];

				if(smc != '%')
				{
					if(smc == '\n' && breakString != null) //multi-line support
						sb.Append(breakString);
					else
						sb.Append(smc);
				}
				else
				{
					//at %
					i++;
					// A % at the very end reads '\0', which matches no case, so the trailing % is
					// dropped.
					char pp = i < count ? maskString[i] : '\0';
					bool isLiteral = (pp >= '0' && pp <= '9') || (pp >= 'a' && pp <= 'f');
					int ci0 = -1;
					// A digit after a non-literal code picks a series inside the current group;
					// for example "%v2" gives ci0 = 1.
					if(!isLiteral && i+1 < count && char.IsDigit(maskString[i+1]))
					{
						if(valuesAt == -1)
						{
							// Without the gallery multi-flag, groups are fixed blocks, e.g. j = 5
							// and seriesInScope = 3 give valuesAt = 3. With the flag, valuesAt
							// walks back to the first of the consecutive series that share this
							// gallery.
							if(!allUsed)
								valuesAt = j/seriesInScope*seriesInScope;
							else
							{
								valuesAt = j;
								while(valuesAt > 0 && this.GetSeriesAttributes(valuesAt - 1).Gallery == gallery)
									valuesAt--;
							}
						}
						ci0 = maskString[i+1]-'1';
						i++;
						// This break leaves the while loop, not the switch, so a series index past
						// the group ends the text at that point.
						if(ci0 >= seriesInScope)
							break;
					}

					ILabelCollection pLegendTexts;
					string pLegendText;
					switch(pp)
					{
						case '%':
							sb.Append('%');
							break;

						// SERIES LEGEND
						case 's':
							pLegendTexts = data.GetSeriesAttributes();
							pLegendText = pLegendTexts == null ? null : pLegendTexts[ci0 >= 0 ? valuesAt + ci0 : j];
							// An empty series legend sets skipSeparators, so the following spaces,
							// hyphens and newlines are not output.
							if(pLegendText == null || pLegendText.Length == 0)
								skipSeparators = true;
							else
								sb.Append(ChartUtil.FormatLegendText(ci, pLegendText, flag));
							break;

						// POINT LEGEND
						case 'l':
							pLegendTexts = data.GetValuesLegend(false);
							if(pLegendTexts == null)
							{
								skipSeparators = true;
								// legendAt still advances when no legends exist, which keeps any
								// later %l aligned with its point.
								legendAt++;
								break;
							}
							if(ci0 < 0)
								ci0 = legendAt++;
							// The modulo wraps past the last point, e.g. ii = 9 and seriesSize =
							// 10 make the second %l read point 0.
							pLegendText = pLegendTexts[(ii + ci0) % seriesSize];
							if(pLegendText == null || pLegendText.Length == 0)
								skipSeparators = true;
							else
								sb.Append(ChartUtil.FormatLegendText(ci, pLegendText, flag));
							break;

						case 'k':
							pLegendTexts = data.GetValuesLegend(true);
							if(pLegendTexts != null)
							{
								pLegendText = pLegendTexts[(ii + yLegendAt) % seriesSize];
								if(pLegendText == null || pLegendText.Length == 0)
									skipSeparators = true;
								else
									sb.Append(ChartUtil.FormatLegendText(ci, pLegendText, flag));
							}
							yLegendAt++;
							break;

						///////////////////////
						// X-VALUES
						case 'x':
							if(hasX)
							{
								sb.Append(formatX.FormatNumber(data.X[j,(ii+xAt)%seriesSize] / axisX.ScaleUnit));
								xAt++;
							}
							break;

						///////////////////////
						// Y1, Y2 VALUE
						case 'i':
							if(isIni)
							{
								sb.Append(formatY.FormatNumber(data.YFrom[j,(ii+iniAt)%seriesSize] / axisY.ScaleUnit));
								iniAt++;
							}
							break;

						case 'v':
							double valueY;
							if(ci0 < 0)
							{
								valueY = data.Y[j,(ii+valueAt)%seriesSize];
								valueAt++;
							}
							else
								valueY = data.Y[valuesAt + ci0, ii];
							sb.Append(formatY.FormatNumber(valueY / axisY.ScaleUnit));
							break;

						///////////////////////
						// SERIES TOTAL
						case 'p':
						case 't':
							// The series total is fetched only while it still tests as null, so
							// several %t or %p codes share one call.
							if(DataValues.IsNull(totalSeries))
								totalSeries = data.GetSeriesTotal(j, out totalSeriesX, out totalSeriesY);
							if(pp == 't')
								sb.Append(formatY.FormatNumber(totalSeries));
							else
							{
								double percent;
								// A zero total gives 0 instead of dividing by zero. Otherwise, Y =
								// 25 and a total of 200 give 12.5, which a "N2" format prints as
								// "12.50".
								if(totalSeries == 0d)
									percent = 0d;
								else
									percent = data.Y[ci0 >= 0 ? valuesAt + ci0 : j, ii] / totalSeries * 100d;
								sb.Append(percent.ToString(decimalFormat, ci));
							}
							break;

						///////////////////////
						// POINT TOTAL
						case 'P':
						case 'T':
							if(DataValues.IsNull(totalPoint))
								totalPoint = data.GetPointTotal(ii, out totalPointX, out totalPointY);
							if(pp == 'T')
								sb.Append(formatY.FormatNumber(totalPoint));
							else
							{
								double percentTotal;
								if(totalPoint == 0d)
									percentTotal = 0d;
								else
									percentTotal = data.Y[ci0 >= 0 ? valuesAt + ci0 : j, ii] / totalPoint * 100d;
								sb.Append(percentTotal.ToString(decimalFormat, ci));
							}
							break;

						case 'S':
							sb.Append(row);
							break;

						case 'N':
							sb.Append(col);
							break;

						///////////////////////
						// POINT TEXT
						case 'L':
							string colText = null;
							if(pointAttributes != null)
							{
								// Text set for this exact point comes first, then the entry at
								// series index -1 for the same point.
								PointAttributes point = pointAttributes.GetOrCreate(j, ii);
								if(point != null)
									colText = point.Text;
								if(colText == null)
								{
									point = pointAttributes.GetOrCreate(-1, ii);
									if(point != null)
										colText = point.Text;
								}
							}
							if(colText != null)
								sb.Append(colText);
							break;

						default:
							// For %0–%9 or %a–%f the % is output and i steps back, so that
							// character is copied literally on the next pass. Other unknown codes
							// output nothing.
							if(isLiteral)
							{
								sb.Append('%');
								i--;
							}
							break;
					}
				}

				i++;
				if(skipSeparators)
				{
					// Skipping stops at the first other character, so "%s - %v" with an empty
					// series name gives only the value.
					while(i < count && (maskString[i] == '\n' || maskString[i] == ' ' || maskString[i] == '-'))
						i++;
				}
			}

			return sb.ToString();
		}

		internal string CheckLicense(out string extra)
		{
			extra = null;
			LicenseStatus licFlags = licenseChecker.l();
			int flags = (int)licFlags;
			// Expired is tested before Invalid, so a status with both bits returns "LicExpired"
			// and leaves extra null.
			if((licFlags & LicenseStatus.Expired) != 0)
				return "LicExpired";
			if((licFlags & LicenseStatus.Invalid) != 0)
			{
				extra = flags.ToString("X", Culture);
				return "LicInvalid";
			}
			// Any status that is neither expired nor invalid returns "LicError", with the raw bits
			// in hex as detail.
			extra = flags.ToString("X", Culture);
			return "LicError";
		}

		internal static string GetResourceString(string name)
		{
			ResourceManager resourceManager = CreateResourceManager("CfxStrings", (Type)null);
			// The set is opened for the UI culture with parent fallback and closed after one read,
			// so each call reloads it.
			ResourceSet resourceSet = resourceManager.GetResourceSet(Thread.CurrentThread.CurrentUICulture,true,true);
			string rets  = resourceSet.GetString(name);
			resourceSet.Close();
			return rets;
		}

		internal static string GetFormattedResource(string name, params object[] args)
		{
			string value = GetResourceString(name);
			// Arguments are formatted with CurrentCulture, while the text itself was picked by
			// CurrentUICulture.
			return string.Format(Thread.CurrentThread.CurrentCulture,value,args);
		}

		private string LookUpResourceString(string name)
		{
			// Entries in localizedStrings override the resource table, but a null entry falls
			// through to it.
			if(localizedStrings != null)
			{
				string str = (string) localizedStrings[name];
				if(str != null)
					return str;
			}
			// The string table is loaded only on first use and kept in resourceSet for later
			// lookups.
			if(resourceSet == null)
				this.LoadStringTable();
			return resourceSet.GetString(name);
		}
	#endregion Props
	}
}
