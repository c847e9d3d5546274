/*
 * Generates synthetic chart data in place of a real data source. The constructor reads the chart's
 * random-data styles and axis bounds, and an optional gallery design may override the series and
 * point counts. TransformFieldMap then decides which fields exist, and GetItemProperties builds
 * one RandomFieldDescriptor per field. While rows are enumerated, Current hands out the provider
 * itself, and each descriptor's GetValue calls back into NextRandomValue, GetPointLabel or
 * AdjustDate. Those methods use the shared position, currentUsage and seriesValueIndex state, so
 * the usage set through CurrentFieldUsage before a field is read decides which range and rules
 * produce the value.
 */
using DravoTec.WinForms.Internal;
using System;
using System.ComponentModel;
using System.Globalization;
namespace DravoTec.WinForms.DataProviders
{
    internal partial class RandomDataProvider : IDataProviderEx
    {
        /// <summary>
        /// Prefix for the padding columns added in cross-tab mode; the number appended is the
        /// column's index, giving names such as "CrossTabField3".
        /// </summary>
        private const string CrossTabFieldPrefix = "CrossTabField";
        private int seriesCount;
        private int pointCount;
        /// <summary>
        /// Current row index; starts at -1 so the first MoveNext lands on row 0.
        /// </summary>
        private int position;
        /// <summary>
        /// Range for Y values, produced as an unsampled random walk.
        /// </summary>
        private RandomDataProvider.AxisRange valueRange;
        /// <summary>
        /// Range for X values, sampled once per point count and sorted, so X grows with the row
        /// index.
        /// </summary>
        private RandomDataProvider.AxisRange xValueRange;
        private IGalleryDesign galleryDesign;
        private FieldMapCollection fieldMaps;
        private PropertyDescriptorCollection itemProperties;
        private FieldUsage currentUsage;
        /// <summary>
        /// Buffer of one row's values across series, filled by the gallery design and handed out
        /// one per Value read.
        /// </summary>
        private double[] seriesValues;
        /// <summary>
        /// Next slot to hand out from seriesValues; Current resets it to 0 for each row.
        /// </summary>
        private int seriesValueIndex;
        /// <summary>
        /// A non-empty value switches the provider into cross-tab mode (see IsCrossTab).
        /// </summary>
        private string crossTabHeading;
        private RandomDataStyles styles;
        private bool fromValues;
        /// <summary>
        /// Set when a row-heading field maps to a DateTime property, so GetItemProperties types
        /// that column as DateTime.
        /// </summary>
        private bool dateRowHeading;
        private Axis xAxis;
        /// <summary>
        /// Mutable struct held in fields and called in place, so the samples it caches stay with
        /// the provider between calls.
        /// </summary>
        private struct AxisRange
        {
            private double minimum;
            private double maximum;
            private double range;
            private bool isSampled;
            private int sampleCount;
            private double[] samples;
            /// <summary>
            /// Takes the axis bounds, or falls back to 0..100 (-100..100 with negativeValues) when
            /// the axis autoscales or a bound holds one of the extreme values tested below.
            /// Reversed bounds are swapped, e.g. Min 50, Max 10 gives minimum 10 and range 40.
            /// Clearing samples forces the next sampled read to rebuild them.
            /// </summary>
            public void Initialize(Axis axis, int points, bool sampled, bool negativeValues)
            {
                double min = axis.Min;
                double max = axis.Max;
                if (axis.AutoScale || min == double.MaxValue || max == double.MaxValue || max == -1.79769313486231E+308 || min == -1.79769313486231E+308)
                {
                    min = 0.0;
                    max = 100.0;
                    if (negativeValues)
                    {
                        min = -100.0;
                    }
                }
                if (max < min)
                {
                    ChartUtil.Swap(ref min, ref max);
                }
                this.range = max - min;
                this.maximum = max;
                this.minimum = min;
                this.sampleCount = points;
                this.isSampled = sampled;
                this.samples = null;
            }
            /// <summary>
            /// In sampled mode the first call builds sampleCount walk values, pins slot 0 to
            /// minimum + 1% of the range (and the last slot to maximum - 1% unless fromValue),
            /// sorts them and then returns samples[index]. Later calls reuse the array, so index
            /// must lie in 0..sampleCount-1. In unsampled mode it returns one fresh walk step.
            /// </summary>
            public double GetSampledValue(Random random, double previous, int index, bool narrow, bool fromValue)
            {
                if (this.isSampled)
                {
                    if (this.samples == null)
                    {
                        this.samples = new double[this.sampleCount];
                        for (int i = 0; i < this.sampleCount; i++)
                        {
                            previous = this.NextWalkValue(random, previous, narrow, fromValue);
                            this.samples[i] = previous;
                        }
                        this.samples[0] = this.minimum + this.range / 100.0;
                        if (!fromValue)
                        {
                            this.samples[this.sampleCount - 1] = this.maximum - this.range / 100.0;
                        }
                        // Sorting ascending makes the value returned for a point rise with its
                        // index, as X values need.
                        Array.Sort<double>(this.samples);
                    }
                    return this.samples[index];
                }
                return this.NextWalkValue(random, previous, narrow, fromValue);
            }
            /// <summary>
            /// With no previous value (NaN), returns a uniform value in the start..start+span
            /// window. With narrow, that window is a third of the range: the upper third for plain
            /// values and the lower third for from-values. Example: range 0..90 gives 60..90 or
            /// 0..30. Otherwise it steps by up to ±range/5.
            /// </summary>
            public double NextWalkValue(Random random, double previous, bool narrow, bool fromValue)
            {
                double span = this.range;
                double start = this.minimum;
                if (narrow)
                {
                    span /= 3.0;
                    if (!fromValue)
                    {
                        start = this.minimum + span * 2.0;
                    }
                }
                if (double.IsNaN(previous))
                {
                    return random.NextDouble() * span + start;
                }
                double increase = this.range / 5.0 * random.NextDouble();
                double decrease = this.range / 5.0 * random.NextDouble();
                double value = previous + increase - decrease;
                // Below minimum, the decrease is added back, leaving previous + increase. Above
                // maximum, the decrease is taken off again. Example: range 100, previous 95,
                // increase 15, decrease 5 gives 105, which becomes 100.
                if (value < this.minimum)
                {
                    value += decrease;
                }
                else if (value > this.maximum)
                {
                    value -= decrease;
                }
                return value;
            }
            public double GetMinimum() => this.minimum;

            public double GetMaximum() => this.maximum;
        }

        /// <summary>
        /// One descriptor per field, each with its own Random seeded by the field index, so a field
        /// with a given index yields the same sequence every time. lastValue carries the walk from
        /// one point to the next, and date advances per read.
        /// </summary>
        private class RandomFieldDescriptor : TypedDescriptor
        {
            private int index;
            private double lastValue;
            private Random random;
            private TypeCode typeCode;
            private DateTime date = DateTime.Today;
            public RandomFieldDescriptor(string name, Type type, int index) : base(name, type)
            {
                this.index = index;
                this.lastValue = double.NaN;
                this.random = new Random(index);
                this.typeCode = Type.GetTypeCode(this.propertyType);
            }
            /// <summary>
            /// The component must be the RandomDataProvider itself, as returned by Current. A Label
            /// usage forces a string unless the field is a DateTime. Numeric values are truncated
            /// by the casts, and types not listed (Boolean, for example) give null.
            /// </summary>
            public override object GetValue(object component)
            {
                RandomDataProvider provider = (RandomDataProvider)component;
                TypeCode typeCode = this.typeCode;
                if (provider.currentUsage == FieldUsage.Label && typeCode != TypeCode.DateTime)
                {
                    typeCode = TypeCode.String;
                }
                // Only numeric fields advance the walk, so reading labels or dates draws nothing
                // from this descriptor's Random.
                if (typeCode != TypeCode.String && typeCode != TypeCode.DateTime)
                {
                    this.lastValue = provider.NextRandomValue(this.index, this.lastValue, this.random);
                }
                switch (typeCode)
                {
                    case TypeCode.SByte:
                    case TypeCode.Byte:
                        return (byte)this.lastValue;
                    case TypeCode.Int16:
                        return (short)this.lastValue;
                    case TypeCode.UInt16:
                        return (ushort)this.lastValue;
                    case TypeCode.Int32:
                        return (int)this.lastValue;
                    case TypeCode.UInt32:
                        return (uint)this.lastValue;
                    case TypeCode.Int64:
                        return (long)this.lastValue;
                    case TypeCode.UInt64:
                        return (ulong)this.lastValue;
                    case TypeCode.Single:
                        return (float)this.lastValue;
                    case TypeCode.Double:
                        return this.lastValue;
                    case TypeCode.Decimal:
                        return (decimal)this.lastValue;
                    case TypeCode.DateTime:
                        this.date = provider.AdjustDate(this.date);
                        return this.date;
                    case TypeCode.String:
                        return provider.GetPointLabel(base.Name);
                    default:
                        return null;
                }
            }
        }

        /// <summary>
        /// The Y range is unsampled and the X range is sampled with the initial point count. If the
        /// gallery design asks for specific series or point counts, those replace the given ones,
        /// and the X range is re-initialised because its sample count depends on the point count.
        /// </summary>
        public RandomDataProvider(IAmbient ambient, int series, int points, PropertyDescriptorCollection properties)
        {
            this.crossTabHeading = string.Empty;
            this.seriesCount = series;
            this.pointCount = points;
            this.itemProperties = properties;
            Chart chart = (Chart)ambient;
            this.styles = chart.RandomData.Style;
            this.fromValues = ((this.styles & RandomDataStyles.FromValues) != RandomDataStyles.None);
            AttributesBase globalAttributes = ambient.GlobalAttributes;
            this.valueRange = default(RandomDataProvider.AxisRange);
            this.valueRange.Initialize(globalAttributes.axisY, points, false, (this.styles & RandomDataStyles.NegativeValues) > RandomDataStyles.None);
            this.xValueRange = default(RandomDataProvider.AxisRange);
            this.xAxis = globalAttributes.axisX;
            this.xValueRange.Initialize(this.xAxis, points, true, (this.styles & RandomDataStyles.NegativeValues) > RandomDataStyles.None);
            this.galleryDesign = (IGalleryDesign)globalAttributes.galleryType.GetAttr(globalAttributes.galleryIndex, GalleryAttribute.DesignObject, 0, null);
            if (this.galleryDesign != null)
            {
                int desiredSeries = this.galleryDesign.DesiredSeries;
                // -1 means no preference, so the series count is rounded up to a multiple of the
                // gallery's series per group, e.g. 5 series with groups of 3 gives (5+2)/3*3 = 6.
                if (desiredSeries != -1)
                {
                    this.seriesCount = desiredSeries;
                }
                else
                {
                    int numSeries = globalAttributes.galleryType.GetNumSeries(globalAttributes.galleryIndex);
                    this.seriesCount = ((this.seriesCount + numSeries - 1) / numSeries * numSeries);
                }
                this.galleryDesign.SetRange(this.valueRange.GetMinimum(), this.valueRange.GetMaximum());
                int desiredPoints = this.galleryDesign.DesiredPoints;
                if (desiredPoints != -1)
                {
                    this.pointCount = desiredPoints;
                    this.xValueRange.Initialize(this.xAxis, this.pointCount, true, (this.styles & RandomDataStyles.NegativeValues) > RandomDataStyles.None);
                }
            }
            this.position = -1;
        }
        private bool IsCrossTab => !string.IsNullOrEmpty(this.crossTabHeading);

        /// <summary>
        /// Stores the incoming map, then works in one of two modes. With no map and no styles it
        /// returns null. With no map and some styles it builds a default map. With a map it
        /// rewrites the cross-tab heading fields. The stored fieldMaps keeps the original usages,
        /// which GetItemProperties later reads.
        /// </summary>
        FieldMapCollection IDataProviderEx.TransformFieldMap(FieldMapCollection fieldMapCollection)
        {
            this.fieldMaps = fieldMapCollection;
            if (FieldMapCollection.IsNullOrEmpty(this.fieldMaps))
            {
                if (this.styles == RandomDataStyles.None)
                {
                    return null;
                }
                fieldMapCollection = new FieldMapCollection();
                int fieldIndex = 0;
                if (this.itemProperties != null)
                {
                    // Plottable properties become values. With FromValues, even-indexed ones
                    // become from-values, so they pair up as from/to. Strings become labels unless
                    // X values are requested, and DateTime properties become X values only when
                    // they are.
                    foreach (PropertyDescriptor propertyDescriptor in this.itemProperties)
                    {
                        if (RandomDataProvider.IsPlottableType(propertyDescriptor.PropertyType))
                        {
                            if ((this.styles & RandomDataStyles.FromValues) != RandomDataStyles.None && fieldIndex % 2 == 0)
                            {
                                fieldMapCollection.Add(new FieldMap(propertyDescriptor.Name, FieldUsage.FromValue));
                            }
                            else
                            {
                                fieldMapCollection.Add(new FieldMap(propertyDescriptor.Name, FieldUsage.Value));
                            }
                            fieldIndex++;
                        }
                        else if (propertyDescriptor.PropertyType == typeof(string))
                        {
                            if ((this.styles & RandomDataStyles.XValues) == RandomDataStyles.None)
                            {
                                fieldMapCollection.Add(new FieldMap(propertyDescriptor.Name, FieldUsage.Label));
                            }
                        }
                        else if (propertyDescriptor.PropertyType == typeof(DateTime))
                        {
                            if ((this.styles & RandomDataStyles.XValues) != RandomDataStyles.None)
                            {
                                fieldMapCollection.Add(new FieldMap(propertyDescriptor.Name, FieldUsage.XValue));
                            }
                        }
                    }
                }
                else
                {
                    // Synthetic layout, e.g. Labels|XValues|FromValues with 2 series: Label, Field
                    // 2 (X), Field 3 (from), Field 4, Field 5 (from), Field 6. These names match
                    // those GetItemProperties generates for the same styles.
                    if ((this.styles & RandomDataStyles.Labels) != RandomDataStyles.None)
                    {
                        fieldMapCollection.Add(new FieldMap("Label", FieldUsage.Label));
                        fieldIndex++;
                    }
                    if ((this.styles & RandomDataStyles.XValues) != RandomDataStyles.None)
                    {
                        fieldMapCollection.Add(new FieldMap(RandomDataProvider.GetFieldName(fieldIndex++), FieldUsage.XValue));
                    }
                    int series = 0;
                    while (series < this.seriesCount)
                    {
                        if ((this.styles & RandomDataStyles.FromValues) != RandomDataStyles.None)
                        {
                            fieldMapCollection.Add(new FieldMap(RandomDataProvider.GetFieldName(fieldIndex++), FieldUsage.FromValue));
                        }
                        fieldMapCollection.Add(new FieldMap(RandomDataProvider.GetFieldName(fieldIndex++), FieldUsage.Value));
                        series++;
                    }
                }
                return fieldMapCollection;
            }
            FieldMapCollection result = new FieldMapCollection();
            foreach (FieldMap field in this.fieldMaps)
            {
                FieldMap item = field;
                // A column heading records the cross-tab heading and turns into a value field. A
                // row heading becomes a label, or an X value when the matching item property is a
                // DateTime.
                if (field.Usage == FieldUsage.ColumnHeading || field.Usage == FieldUsage.RowHeading)
                {
                    item = new FieldMap();
                    if (field.Usage == FieldUsage.ColumnHeading)
                    {
                        this.crossTabHeading = field.DisplayName;
                        item.Usage = FieldUsage.Value;
                    }
                    else if (this.itemProperties == null)
                    {
                        item.Usage = FieldUsage.Label;
                    }
                    else
                    {
                        foreach (PropertyDescriptor propertyDescriptor in this.itemProperties)
                        {
                            if (propertyDescriptor.Name == field.Name)
                            {
                                if (propertyDescriptor.PropertyType == typeof(DateTime))
                                {
                                    item.Usage = FieldUsage.XValue;
                                    this.dateRowHeading = true;
                                }
                                else
                                {
                                    item.Usage = FieldUsage.Label;
                                }
                                break;
                            }
                        }
                    }
                    item.DisplayName = field.DisplayName;
                    item.Name = field.Name;
                }
                else if (field.Usage == FieldUsage.FromValue)
                {
                    this.fromValues = true;
                }
                result.Add(item);
            }
            // Cross-tab mode drops the item properties and pads the map to seriesCount + 1
            // entries. Example: 2 entries and 4 series add CrossTabField2 to CrossTabField4.
            if (this.IsCrossTab)
            {
                this.itemProperties = null;
                while (result.Count < this.seriesCount + 1)
                {
                    result.Add(new FieldMap(string.Format(CultureInfo.CurrentCulture, "{0}{1}", new object[]
                    {
                        CrossTabFieldPrefix,
                        result.Count
                    }), FieldUsage.Value));
                }
            }
            return result;
        }
        /// <summary>
        /// In cross-tab mode, supplies one double column per series, named after the heading plus
        /// the series index; otherwise it supplies none.
        /// </summary>
        PropertyDescriptorCollection IDataProviderEx.PostColumnItems()
        {
            if (this.IsCrossTab)
            {
                PropertyDescriptor[] descriptors = new PropertyDescriptor[this.seriesCount];
                for (int i = 0; i < this.seriesCount; i++)
                {
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor(string.Concat(this.crossTabHeading, " ", i), typeof(double), i);
                }
                return new PropertyDescriptorCollection(descriptors);
            }
            return null;
        }
        bool IDataProviderEx.DynamicSeriesIndex => true;
        IDataProvider IDataProviderEx.DataProvider => null;
        FieldUsage IDataProviderEx.CurrentFieldUsage
        {
            get => this.currentUsage;
            set => this.currentUsage = value;
        }
        bool IDataProviderEx.ForceRandomData
        {
            get => false;
            set
            {
            }
        }
        object IDataProviderEx.GetDataSource(Chart chart) => null;
        void IDataProviderEx.SetDataSource(object dataSource)
        {
        }
        int IDataProviderEx.Series
        {
            get => this.seriesCount;
            // A buffer smaller than the new series count is dropped, so NextRandomValue
            // reallocates it at the right size.
            set
            {
                this.seriesCount = value;
                if (this.seriesValues != null && this.seriesValues.Length < this.seriesCount)
                {
                    this.seriesValues = null;
                }
            }
        }
        int IDataProviderEx.Points
        {
            get => this.pointCount;
            // Re-initialising also discards the cached X samples, so they are rebuilt for the new
            // point count.
            set
            {
                this.pointCount = value;
                this.xValueRange.Initialize(this.xAxis, value, true, (this.styles & RandomDataStyles.NegativeValues) > RandomDataStyles.None);
            }
        }
        /// <summary>
        /// The field count comes from the item properties if present, otherwise from the stored map
        /// (seriesCount + 1 in cross-tab mode), otherwise from the styles. Positions past the
        /// stored map in cross-tab mode get the same CrossTabField names that TransformFieldMap
        /// padded with.
        /// </summary>
        PropertyDescriptorCollection IDataProvider.GetItemProperties()
        {
            int count;
            if (this.itemProperties != null)
            {
                count = this.itemProperties.Count;
            }
            else if (!FieldMapCollection.IsNullOrEmpty(this.fieldMaps))
            {
                count = this.IsCrossTab ? this.seriesCount + 1 : this.fieldMaps.Count;
            }
            else
            {
                count = this.seriesCount;
                if ((this.styles & RandomDataStyles.FromValues) != RandomDataStyles.None)
                {
                    count *= 2;
                }
                if ((this.styles & RandomDataStyles.XValues) != RandomDataStyles.None)
                {
                    count++;
                }
                if ((this.styles & RandomDataStyles.Labels) != RandomDataStyles.None)
                {
                    count++;
                }
            }
            PropertyDescriptor[] descriptors = new PropertyDescriptor[count];
            for (int i = 0; i < count; i++)
            {
                if (this.itemProperties != null)
                {
                    PropertyDescriptor propertyDescriptor = this.itemProperties[i];
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor(propertyDescriptor.Name, propertyDescriptor.PropertyType, i);
                }
                else if (!FieldMapCollection.IsNullOrEmpty(this.fieldMaps) && i < this.fieldMaps.Count)
                {
                    FieldMap fieldMap = this.fieldMaps[i];
                    Type type = typeof(double);
                    FieldUsage usage = fieldMap.Usage;
                    if (usage == FieldUsage.Label || usage == FieldUsage.KeyLabel)
                    {
                        type = typeof(string);
                    }
                    else if (usage == FieldUsage.RowHeading)
                    {
                        type = this.dateRowHeading ? typeof(DateTime) : typeof(string);
                    }
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor(fieldMap.Name, type, i);
                }
                else if (!FieldMapCollection.IsNullOrEmpty(this.fieldMaps) && this.IsCrossTab)
                {
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor(string.Format(CultureInfo.CurrentCulture, "{0}{1}", new object[]
                    {
                        CrossTabFieldPrefix,
                        i
                    }), typeof(double), i);
                }
                else if (i == 0 && (this.styles & RandomDataStyles.Labels) != RandomDataStyles.None)
                {
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor("Label", typeof(string), i);
                }
                else
                {
                    descriptors[i] = new RandomDataProvider.RandomFieldDescriptor(RandomDataProvider.GetFieldName(i), typeof(double), i);
                }
            }
            return new PropertyDescriptorCollection(descriptors);
        }
        /// <summary>
        /// Restarts the per-row series buffer and returns the provider itself as the component that
        /// descriptors read from.
        /// </summary>
        object IDataProvider.Current
        {
            get
            {
                this.seriesValueIndex = 0;
                return this;
            }
        }
        int IDataProvider.Position
        {
            get => this.position;
            set => this.position = value;
        }
        int IDataProvider.Count => this.pointCount;
        /// <summary>
        /// Clears the usage so the previous row's last usage does not carry over into the next row.
        /// </summary>
        bool IDataProvider.MoveNext()
        {
            this.position++;
            this.currentUsage = FieldUsage.Default;
            return this.position < this.pointCount;
        }
        DataProviderFlags IDataProvider.Flags => DataProviderFlags.IsSeriesGenerated | (this.HasItemProperties ? DataProviderFlags.HasItemProperties : DataProviderFlags.None);
        /// <summary>
        /// Generated data never changes, so handlers are neither stored nor raised.
        /// </summary>
        event DataChangedEventHandler IDataProvider.DataChanged
        {
            add
            {
            }
            remove
            {
            }
        }
        /// <summary>
        /// One-based display names: index 0 gives "Field 1".
        /// </summary>
        private static string GetFieldName(int index)
        {
            return string.Format(CultureInfo.InvariantCulture, "Field {0}", new object[]
			{
				index + 1
			});
        }
        /// <summary>
        /// IsNumericType covers the integer types, float and decimal; double is added here.
        /// </summary>
        public static bool IsPlottableType(Type type)
        {
            return type.Equals(typeof(double)) || type.Equals(typeof(float)) || RandomDataProvider.IsNumericType(type);
        }
        public static bool IsNumericType(Type type)
        {
            return type.Equals(typeof(byte)) || type.Equals(typeof(sbyte)) || type.Equals(typeof(short)) || type.Equals(typeof(ushort)) || type.Equals(typeof(int)) || type.Equals(typeof(uint)) || type.Equals(typeof(long)) || type.Equals(typeof(ulong)) || type.Equals(typeof(float)) || type.Equals(typeof(decimal));
        }
        private bool HasItemProperties => this.itemProperties != null || !FieldMapCollection.IsNullOrEmpty(this.fieldMaps);

        /// <summary>
        /// X usage reads the sorted X sample for the current position. Other usages walk the Y
        /// range, narrowed to a third when from-values are in play, with the lower third used for
        /// the from side.
        /// </summary>
        internal double NextRandomValue(int fieldIndex, double previous, Random random)
        {
            double value;
            if (this.currentUsage == FieldUsage.XValue)
            {
                value = this.xValueRange.GetSampledValue(random, previous, this.position, false, false);
            }
            else
            {
                value = this.valueRange.GetSampledValue(random, previous, this.position, this.fromValues, this.currentUsage == FieldUsage.FromValue);
            }
            // Only Value reads go through the gallery design. When a row starts or the buffer is
            // used up, the walk value seeds slot 0 and the design fills the buffer. Example with 3
            // series: the first Value read fills it and returns slot 0, the next two return slots
            // 1 and 2, and a fourth refills it.
            if (this.galleryDesign == null || this.currentUsage != FieldUsage.Value)
            {
                return value;
            }
            if (this.seriesValues == null)
            {
                this.seriesValues = new double[this.seriesCount];
            }
            if (this.seriesValueIndex == 0 || this.seriesValueIndex == this.seriesValues.Length)
            {
                this.seriesValues[0] = value;
                this.galleryDesign.GetRandomData(this.seriesValues, random, fieldIndex, this.seriesCount, this.position, this.pointCount);
                this.seriesValueIndex = 0;
            }
            return this.seriesValues[this.seriesValueIndex++];
        }
        /// <summary>
        /// Uses the gallery design's label when it gives a non-empty one; otherwise the field name
        /// plus the one-based point, e.g. "Label 3" at position 2.
        /// </summary>
        internal string GetPointLabel(string name)
        {
            string text;
            if (this.galleryDesign != null)
            {
                text = this.galleryDesign.GetLabel(this.position);
            }
            else
            {
                text = string.Empty;
            }
            if (string.IsNullOrEmpty(text))
            {
                text = name + " " + (this.position + 1).ToString(CultureInfo.CurrentCulture);
            }
            return text;
        }
        /// <summary>
        /// At row 0 the date is rewound by the point count, then every call adds a day. With one
        /// read per point and 5 points starting today, row 0 is four days ago and row 4 is today.
        /// </summary>
        internal DateTime AdjustDate(DateTime date)
        {
            if (this.position == 0)
            {
                date = date.AddDays((double)(-(double)this.pointCount));
            }
            return date.AddDays(1.0);
        }
    }
}
