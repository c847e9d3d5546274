/*
 * Holds the chart's numeric values and fills them from data sources. DataValues owns three
 * DataArray tables and the series and point counts. Y is always sized, while X and YFrom are
 * resized only once they hold data. Each resize, clear or new value repaints the chart unless
 * updates are suspended. LabelCollection stores axis labels that grow when written.
 * DataSourceSettings picks an IDataProvider for a source and copies its rows into DataValues, the
 * X-axis labels and the series names, between SuspendUpdate and ResumeUpdate so the chart repaints
 * once.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DravoTec.WinForms.DataProviders;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>The chart's values as the painting code reads them.</summary>
	public interface IData
	{
		IDataArray X { get; }
		IDataArray Y { get; }
		IDataArray YFrom { get; }
		int Series { get; }
		int Points { get; }
		void SuspendUpdate();
		void ResumeUpdate();
		ILabelCollection GetSeriesAttributes();
		ILabelCollection GetValuesLegend(bool keyLabels);
		double GetSeriesTotal(int series, out double totalX, out double totalY);
		double GetPointTotal(int point, out double totalX, out double totalY);
		bool IsHidden(int series, int point);
		bool InterpolateHidden { get; }
	}

	/// <summary>One table of values, series by points.</summary>
	public interface IDataArray
	{
		double this[int series, int point] { get; set; }
		double this[int point] { get; set; }
		bool HasData { get; }
		bool Shared { get; set; }
		void Clear();
		CompactFormulaHandler CompactFormula { get; set; }
	}

	/// <summary>Labels by index: axis labels, series legends.</summary>
	public interface ILabelCollection
	{
		string this[int index] { get; }
		void Clear();
		int Count { get; }
		int CountNotEmpty { get; }
		Size GetTextExtent(IGraphicsEx graphics, Font font, bool labelsOnly, out bool fixedWidth);
		bool IsEmpty { get; }
	}

	/// <summary>
	/// The chart's values: Y values, optional X and "from" values, series by points. Writing
	/// past the end grows every table; a point nobody wrote reads as <see cref="Chart.Hidden"/>.
	/// </summary>
	public class DataValues : IData, IDataEx
	{
		readonly Chart chart;
		readonly DataArray x, y, yFrom;
		/// <summary>
		/// suspended counts nested SuspendUpdate calls; Changed repaints only while it is zero.
		/// </summary>
		int series, points, suspended;

		internal DataValues(Chart chart)
		{
			this.chart = chart;
			x = new DataArray(this, true);
			y = new DataArray(this, false);
			yFrom = new DataArray(this, false);
		}

		internal IDataAmbient Ambient { get { return chart; } }

		public DataArray X { get { return x; } }
		public DataArray Y { get { return y; } }
		public DataArray YFrom { get { return yFrom; } }

		/// <summary>A Y value by series and point.</summary>
		public double this[int series, int point]
		{
			get { return y[series, point]; }
			set { y[series, point] = value; }
		}
		IDataArray IData.X { get { return x; } }
		IDataArray IData.Y { get { return y; } }
		IDataArray IData.YFrom { get { return yFrom; } }

		/// <summary>The number of series; setting it resizes the values.</summary>
		public int Series
		{
			get { return series; }
			set { Resize(value, points); }
		}

		/// <summary>The number of points in each series; setting it resizes the values.</summary>
		public int Points
		{
			get { return points; }
			set { Resize(series, value); }
		}

		public string RandomDataFile { get; set; }
		public double CompactedBy { get; set; }
		public bool InterpolateHidden { get { return false; } }

		/// <summary>
		/// Negative counts are clamped to 0, so Series = -3 leaves no series. Tables without data
		/// stay empty, and the repaint happens even if the size did not change.
		/// </summary>
		void Resize(int newSeries, int newPoints)
		{
			series = Math.Max(0, newSeries);
			points = Math.Max(0, newPoints);
			y.SetSize(series, points, true);
			if (x.HasData)
				x.SetSize(series, points, true);
			if (yFrom.HasData)
				yFrom.SetSize(series, points, true);
			Changed();
		}

		/// <summary>Drops every value.</summary>
		public void Clear()
		{
			x.Clear();
			y.Clear();
			yFrom.Clear();
			series = points = 0;
			Changed();
		}

		/// <summary>
		/// Asks the chart to recompute data and invalidate, unless updates are suspended or there
		/// is no chart.
		/// </summary>
		void Changed()
		{
			if (suspended == 0 && chart != null)
				chart.Repaint(RepaintFlags.Data | RepaintFlags.Invalidate);
		}

		public void SuspendUpdate() { suspended++; }

		/// <summary>
		/// Calls beyond the matching SuspendUpdate calls do nothing. The last matching call
		/// repaints once, even if nothing changed in between.
		/// </summary>
		public void ResumeUpdate()
		{
			if (suspended > 0 && --suspended == 0)
				Changed();
		}

		/// <summary>
		/// Hidden points are marked by exact equality with the Chart.Hidden sentinel.
		/// </summary>
		public static bool IsNull(double value) { return value == Chart.Hidden; }

		/// <summary>A value that can be drawn: hidden points count as zero.</summary>
		internal static double ToValidValue(double value) { return IsNull(value) ? 0 : value; }

		public bool IsHidden(int s, int p) { return IsNull(y[s, p]); }

		public ILabelCollection GetSeriesAttributes() { return chart.Series; }
		public ILabelCollection GetValuesLegend(bool keyLabels) { return keyLabels ? chart.AxisX.KeyLabels : chart.AxisX.Labels; }

		/// <summary>
		/// Adds one series across all points, with hidden points counted as 0, so Y values 2,
		/// Hidden and 5 give 7. X is summed only when the X table has data. The return value is the
		/// same as totalY.
		/// </summary>
		public double GetSeriesTotal(int s, out double totalX, out double totalY)
		{
			totalX = totalY = 0;
			for (int p = 0; p < points; p++) {
				totalY += ToValidValue(y[s, p]);
				if (x.HasData)
					totalX += ToValidValue(x[s, p]);
			}
			return totalY;
		}

		/// <summary>
		/// The same sum as GetSeriesTotal, taken across every series at one point.
		/// </summary>
		public double GetPointTotal(int p, out double totalX, out double totalY)
		{
			totalX = totalY = 0;
			for (int s = 0; s < series; s++) {
				totalY += ToValidValue(y[s, p]);
				if (x.HasData)
					totalX += ToValidValue(x[s, p]);
			}
			return totalY;
		}

		#region IDataEx

		int IDataEx.Series { get { return series; } set { Series = value; } }
		int IDataEx.Points { get { return points; } set { Points = value; } }
		int IDataEx.GetPointIndex(int point) { return point; }
		int IDataEx.GetPointIndexFromOffset(int point) { return point; }

		/// <summary>Grows the tables so that a write at (s, p) fits.</summary>
		void IDataEx.AdjustSize(DataArray array, int s, int p)
		{
			// Counts only grow. With 2 series and 5 points, a write at (3, 1) gives 4 series and
			// keeps 5 points.
			int newSeries = Math.Max(series, s + 1), newPoints = Math.Max(points, p + 1);
			if (newSeries != series || newPoints != points) {
				series = newSeries;
				points = newPoints;
				// Tables that already hold data are resized first. The table being written to is
				// sized afterwards if it is still empty, so a first write to X creates the whole X
				// table at the current size.
				y.SetSize(series, points, true);
				if (x.HasData)
					x.SetSize(series, points, true);
				if (yFrom.HasData)
					yFrom.SetSize(series, points, true);
			}
			if (!array.HasData)
				array.SetSize(series, points, true);
		}

		/// <summary>
		/// The value itself is not inspected; the write only triggers a repaint, subject to
		/// suspension.
		/// </summary>
		void IDataEx.FitNewValue(int s, int p, bool isXValue, double value) { Changed(); }

		/// <summary>
		/// Shifts Y and any X or YFrom table that holds data by the same count, leaving the series
		/// and point counts as they are.
		/// </summary>
		void IDataEx.ShiftData(int count)
		{
			((IDataArrayEx)y).ShiftData(count);
			if (x.HasData)
				((IDataArrayEx)x).ShiftData(count);
			if (yFrom.HasData)
				((IDataArrayEx)yFrom).ShiftData(count);
		}

		void IDataEx.RandomIfNeeded(RandomFlags flags) { }

		#endregion

		/// <summary>Makes room for a number of series and points (real-time and random data).</summary>
		internal void UpdateDataOrAddArrays(int newSeries, int newPoints, RandomFlags flags)
		{
			// The random-data flags are not used; this is a plain resize with its repaint.
			Resize(newSeries, newPoints);
		}
	}

	/// <summary>Labels of an axis (point labels or key labels), growing as they are set.</summary>
	public class LabelCollection : ILabelCollection, IPersistable, IRequiresAmbient
	{
		readonly ArrayList labels = new ArrayList();
		IAmbient ambient;

		public LabelCollection() { }
		internal LabelCollection(IAmbient ambient) { this.ambient = ambient; }

		public bool UseData { get; set; }

		public string this[int index]
		{
			// An index out of range or a label that was never set reads as an empty string, never
			// null.
			get { return index >= 0 && index < labels.Count ? (string)labels[index] ?? string.Empty : string.Empty; }
			set {
				// Writing past the end pads with nulls, so setting index 5 on an empty list makes
				// Count 6. Each write repaints the layout when an ambient is attached.
				while (labels.Count <= index)
					labels.Add(null);
				labels[index] = value;
				if (ambient != null)
					ambient.Repaint(RepaintFlags.Layout);
			}
		}

		public int Count { get { return labels.Count; } }

		/// <summary>Sets the label after the last one.</summary>
		public void Add(string label) { this[labels.Count] = label; }

		/// <summary>
		/// Null and empty labels are not counted, so IsEmpty can be true while Count is above zero.
		/// </summary>
		public int CountNotEmpty
		{
			get {
				int n = 0;
				foreach (string s in labels)
					if (!string.IsNullOrEmpty(s))
						n++;
				return n;
			}
		}

		public bool IsEmpty { get { return CountNotEmpty == 0; } }

		public void Clear()
		{
			labels.Clear();
			if (ambient != null)
				ambient.Repaint(RepaintFlags.Layout);
		}

		/// <summary>
		/// The widest and the tallest label are measured separately, so the width and height may
		/// come from different labels. labelsOnly is not used, fixedWidth is always false, and
		/// ToSize truncates the measured size.
		/// </summary>
		public Size GetTextExtent(IGraphicsEx graphics, Font font, bool labelsOnly, out bool fixedWidth)
		{
			fixedWidth = false;
			Size size = Size.Empty;
			foreach (string s in labels) {
				if (string.IsNullOrEmpty(s))
					continue;
				Size sz = graphics.MeasureString(s, font).ToSize();
				size = new Size(Math.Max(size.Width, sz.Width), Math.Max(size.Height, sz.Height));
			}
			return size;
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			// The list is handed over as an indexed collection under "Items"; the returned object
			// is not used and saving is not consulted.
			object o = persist.Serialize("Items", labels, null, ObjFlags.Collection | ObjFlags.Indexed);
		}

		void IRequiresAmbient.SetAmbient(IAmbient ambient) { this.ambient = ambient; }
	}
}

namespace DravoTec.WinForms.Internal
{
	/// <summary>What the data tables need of their owner: sizes, growth and notification.</summary>
	public interface IDataEx
	{
		int Series { get; set; }
		int Points { get; set; }
		int GetPointIndex(int point);
		int GetPointIndexFromOffset(int point);
		void AdjustSize(DataArray array, int series, int point);
		void FitNewValue(int series, int point, bool isXValue, double value);
		void ShiftData(int added);
		void SuspendUpdate();
		void ResumeUpdate();
		void Clear();
		void RandomIfNeeded(RandomFlags flags);
	}

	public interface IDataArrayEx : IDataArray
	{
		void ReorderSeries(int[] indices);
		void RemoveSeries(int series);
		IDataEx Data { get; set; }
		void ShiftData(int numPoints);
	}

	/// <summary>A read-only column of a data provider, with the type the provider found for it.</summary>
	public class TypedDescriptor : PropertyDescriptor
	{
		internal readonly Type propertyType;

		public TypedDescriptor(string name, Type type) : base(name, null) { propertyType = type; }

		public override Type PropertyType { get { return propertyType; } }
		public override Type ComponentType { get { return typeof(object); } }
		public override bool IsReadOnly { get { return true; } }
		public override bool CanResetValue(object component) { return false; }
		public override void ResetValue(object component) { }
		public override bool ShouldSerializeValue(object component) { return false; }
		public override void SetValue(object component, object value) { throw new NotSupportedException(); }
		/// <summary>
		/// The value of this column is the row object itself, not a field of it.
		/// </summary>
		public override object GetValue(object component) { return component; }
	}

	/// <summary>
	/// Binds the chart to a data source: finds a provider for it and reads it, each row a
	/// point, each numeric column a series (named by its column), a text column the labels.
	/// </summary>
	public class DataSourceSettings
	{
		readonly Chart chart;
		object dataSource;

		public DataSourceSettings(Chart chart) { this.chart = chart; }

		/// <summary>The provider that reads a data source, or null for a source the chart cannot read.</summary>
		public static IDataProvider DetectDataProvider(object dataSource, Chart chart)
		{
			// Checks in order: the source is already a provider, then a data reader, then a list
			// or list source read through a binding manager. Any other source gives null.
			if (dataSource == null)
				return null;
			IDataProvider provider = dataSource as IDataProvider;
			if (provider != null)
				return provider;
			IDataReader reader = dataSource as IDataReader;
			if (reader != null)
				return new DataReaderProvider(reader);
			if (dataSource is IList || dataSource is IListSource) {
				// A chart that has no binding context yet gets a new one here, so lists can still
				// be read.
				BindingContext context = chart.BindingContext ?? new BindingContext();
				return new BindingManagerProvider(context[dataSource], dataSource);
			}
			return null;
		}

		/// <summary>The provider for the current data source.</summary>
		internal IDataProvider GetDataProvider() { return DetectDataProvider(dataSource, chart); }

		/// <summary>
		/// The source is kept even when no provider is found; in that case the current values and
		/// labels stay as they are.
		/// </summary>
		public void Apply(object source)
		{
			dataSource = source;
			IDataProvider provider = GetDataProvider();
			if (provider != null)
				Read(provider);
		}

		void Read(IDataProvider provider)
		{
			PropertyDescriptorCollection columns = provider.GetItemProperties();
			ArrayList valueColumns = new ArrayList();
			PropertyDescriptor labelColumn = null;
			foreach (PropertyDescriptor pd in columns) {
				Type t = pd.PropertyType;
				if (t == typeof(string) || t == typeof(DateTime)) {
					if (labelColumn == null)
						labelColumn = pd;
				}
				else
					valueColumns.Add(pd);
			}
			DataValues data = chart.Data;
			// The try/finally makes sure ResumeUpdate runs, giving one repaint, even if a
			// conversion throws partway through.
			data.SuspendUpdate();
			try {
				data.Clear();
				chart.AxisX.Labels.Clear();
				int point = 0;
				while (provider.MoveNext()) {
					object row = provider.Current;
					// The series count is set on the first row. With no rows, the values stay
					// cleared, but series attributes are still named below.
					if (point == 0)
						data.Series = valueColumns.Count;
					for (int s = 0; s < valueColumns.Count; s++) {
						object v = ((PropertyDescriptor)valueColumns[s]).GetValue(row);
						// A null or DBNull value becomes a hidden point, and numbers are converted
						// with the invariant culture.
						data.Y[s, point] = v == null || v is DBNull ? Chart.Hidden : Convert.ToDouble(v, CultureInfo.InvariantCulture);
					}
					if (labelColumn != null) {
						object label = labelColumn.GetValue(row);
						// Labels, including DateTime ones, are formatted with the current culture.
						chart.AxisX.Labels[point] = label == null ? string.Empty : Convert.ToString(label, CultureInfo.CurrentCulture);
					}
					point++;
				}
				// Series attributes are added only until there are enough; any extra ones already
				// present are kept, and each series is named after its column.
				for (int s = 0; s < valueColumns.Count; s++) {
					while (chart.Series.Count <= s)
						chart.Series.Add(new SeriesAttributes());
					chart.Series[s].Text = ((PropertyDescriptor)valueColumns[s]).Name;
				}
			}
			finally {
				data.ResumeUpdate();
			}
		}
	}
}
