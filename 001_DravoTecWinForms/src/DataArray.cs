using System;
using System.Security.Permissions;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Util;

namespace DravoTec.WinForms {
    /// <summary>
    /// The <b>DataArray</b> class provides the ability to store two dimensional data arrays and use the underlying
    /// store in chart series as numeric data points.
    /// </summary>
    public class DataArray : IDataArrayEx, IPersistable {

        IDataEx data;
        double[][] points;

        bool isXValue;
        int seriesCount;
        int pointCount;

        CompactFormulaHandler compactFormula;
        bool @shared;

        /// <summary>
        /// Creates an instance of the <see cref="DataArray"/> class.
        /// </summary>
        public DataArray() {
            this.compactFormula = CompactFormulas.Last;
            }

        /// <summary>
        /// Creates an instance of the <see cref="DataArray"/> class, with invariant information.
        /// </summary>
        /// <param name="data">The underlying chart or axis for storage. </param>
        /// <param name="isXValue">Applies to charts in a <b>Scatter</b> gallery, in which x-values
        /// are specified. If <b>true</b>, this <b>DataArray</b> instance contains x-values.</param>
        protected internal DataArray(IDataEx data, bool isXValue) : this() {
            this.data = data;
            this.isXValue = isXValue;
            // An x-value array starts out shared, so all series read one set of values.
            this.@shared = this.isXValue;
            }

        /// <summary>
        /// The DataArray's internal serialization. For internal use only.
        /// </summary>
        /// <param name="saving"><b>True</b>, if the <see cref="DataArray"/> is being saved.</param>
        /// <param name="storage">The <see cref="IPersistBase"/> object doing the serialization.</param>
        void IPersistable.Serialize(bool saving, IPersistBase storage) {
            // Stores points as a jagged array: the first index is the series, the second the
            // point.
            points = (double[][])storage.Serialize("Data", points, null, ObjFlags.Array);
            storage.Serialize("IsXValue", ref isXValue, false);
            storage.Serialize("Shared", ref @shared, false);
            // The counts are rebuilt from points only when loading. Saving leaves seriesCount and
            // pointCount as they were, and the point count is taken from the first series alone.
            if(!saving) {
                if(points != null && points.Length > 0) {
                    this.seriesCount = points.Length;
                    this.pointCount = points[0].Length;
                    }
                else
                    this.pointCount = this.seriesCount = 0;
                }
            }

        /// <summary>
        /// Sets the series count and points count for this object.
        /// </summary>
        /// <param name="seriesCount">Number of series.</param>
        /// <param name="pointCount">Number of points.</param>
        /// <param name="allocHidden">Allocate hidden points.</param>
        public void SetSize(int seriesCount, int pointCount, bool allocHidden)
            {
            double[][] samples = null;
            int n;
            int keptSeries = 0;
            int keptPoints = 0;

            if (@shared)
                {
                seriesCount = 1;
                }

            // Returns early without allocating when nothing changes. This check runs after the
            // shared override, so a shared array asked for 5 series is compared as 1.
            if (seriesCount == this.seriesCount && pointCount == this.pointCount)
                {
                return;
                }

            samples = points;
            points = new double[seriesCount][];

            if (samples != null)
                {
                keptSeries = Math.Min(seriesCount, this.seriesCount);
                keptPoints = Math.Min(pointCount, this.pointCount);

                // When the point count is unchanged, existing series arrays are reused as they
                // are, not copied.
                if (pointCount == this.pointCount)
                    {
                    for (n = 0; n < keptSeries; n++)
                        {
                        points[n] = samples[n];
                        }
                    }
                else
                    {
                    for (n = 0; n < keptSeries; n++)
                        {
                        points[n] = new double[pointCount];

                        for (int m = 0; m < keptPoints; m++)
                            {
                            points[n][m] = samples[n][m];
                            }

                        // fill the new points with hidden values
                        if (allocHidden)
                            {
                            for (int m = keptPoints; m < pointCount; m++)
                                {
                                points[n][m] = Chart.Hidden;
                                }
                            }
                        }
                    }
                }

            // Series beyond the old count get fresh arrays. When there were no old samples, keptSeries
            // is 0 and every series is new.
            for (n = keptSeries; n < seriesCount; n++)
                {
                points[n] = new double[pointCount];

                // fill the new series with hidden values
                if (allocHidden)
                    {
                    for (int m = 0; m < pointCount; m++)
                        {
                        points[n][m] = Chart.Hidden;
                        }
                    }
                }

            this.seriesCount = seriesCount;
            this.pointCount = pointCount;
            }

        /// <summary>
        /// indices[n] names the old series that moves to slot n; it must hold at least seriesCount
        /// valid entries. Shared arrays are left unchanged.
        /// </summary>
        void IDataArrayEx.ReorderSeries(int[] indices) {
            if (points != null)
                {
                double[][] rankedPoints;
                if (!@shared)
                    {
                    rankedPoints = points;
                    points = new double[seriesCount][];
                    for (int n = 0; n < seriesCount; n++)
                        {
                        points[n] = rankedPoints[indices[n]];
                        }
                    }
                }
            }

        void IDataArrayEx.RemoveSeries(int series)
            {
            if (points != null)
                {
                double[][] sample;
                // An index at or beyond the series count is ignored; a negative index is not
                // checked.
                if (series < seriesCount)
                    {
                    sample = points;
                    points = new double[seriesCount - 1][];
                    for (int n = 0; n < series; n++)
                        {
                        points[n] = sample[n];
                        }
                    for (int n = series + 1; n < seriesCount; n++)
                        {
                        points[n - 1] = sample[n];
                        }
                    seriesCount--;
                    }
                }
            }

        #region IDataArrayEx Members

        IDataEx IDataArrayEx.Data
            {
            get { return this.data; }
            set { this.data = value; }
            }

        /// <summary>
        /// Moves each series' values toward higher indices by numPoints, stopping at the data's
        /// point count. The loop runs from the end so no source value is overwritten before it is
        /// read. For example, with 5 points and a shift of 2, points 0..2 move to 2..4. The first
        /// numPoints slots keep their old values.
        /// </summary>
        void IDataArrayEx.ShiftData(int numPoints)
            {
            if (points != null)
                {
                int indexHidden = this.data.Points;
                for(int series = 0; series < seriesCount; series++)
                    {
                    for(int point = indexHidden - 1; point >= numPoints; point--)
                        {
                        points[series][point] = points[series][point - numPoints];
                        }
                    }
                }
            }
        #endregion

        /// <summary>
        /// Gets and sets the value of a point in a series according to its respective indices.
        /// </summary>
        /// <param name="series">The zero-based index of a series.</param>
        /// <param name="point">The zero-based index of the point relative to its series.</param>
        /// <remarks>
        /// The indexers provide convenient access to a point's numeric value. For example, <b>MyNumberData[0, 0]</b>
        /// returns the numeric value of the DataArray's first point in the first series.
        /// </remarks>
        public double this[int series, int point] {
            get {
                if (points == null)
                    {
                    throw new ArgumentOutOfRangeException("series");
                    }

                // All series read series 0 while shared.
                if (this.@shared)
                    {
                    series = 0;
                    }

                // Indices past the stored size return the hidden value 1E108 instead of throwing.
                if (series >= seriesCount)
                    {
                    return Chart.Hidden;
                    }

                if (point >= pointCount)
                    {
                    return Chart.Hidden;
                    }

                // The point index goes through the data's mapping before the array is read.
                return points[series][data.GetPointIndex(point)];
                }
            set {
                // Writing to any series above 0 ends sharing, so the array can then hold separate
                // series.
                if (series > 0)
                    this.@shared = false;
                point = data.GetPointIndexFromOffset(point);
                // AdjustSize runs before the write so that points can be grown to cover the index;
                // the write is skipped if points is still null.
                data.AdjustSize(this, series, point);
                if (points != null)
                    points[series][point] = value;
                data.FitNewValue(series, point, isXValue, value);
                }
            }

        /// <summary>
        /// Gets and sets the value of a point in the first series.
        /// </summary>
        /// <param name="point">The zero-based index of the point relative to its series.</param>
        /// <remarks>
        /// The indexers provide convenient access to a point's numeric value. For example, <b>MyNumberData[0, 0]</b>
        /// returns the numeric value of the DataArray's first point in the first series.
        /// </remarks>
        public double this[int point]
            {
            get
                {
                return this[0, point];
                }
            set
                {
                this[0, point] = value;
                }
            }
        /// <summary>
        /// Clears the stored data.
        /// </summary>
        public void Clear() {
            points = null;
            seriesCount = pointCount = 0;
            }
        /// <summary>
        /// Gets a boolean value indicating whether the DataArray has been initialised with data.
        /// </summary>
        public bool HasData {
            get {
                return points != null;
                }
            }

        /// <summary>
        /// Gets and sets a value determining the compact formula that will be used by compact-mode galleries.
        /// </summary>
        public CompactFormulaHandler CompactFormula {
            get {
                return compactFormula;
                }
            set {
                compactFormula = value;
                }
            }

        /// <summary>
        /// Gets or sets a boolean value specifying whether the series share the same set of values.
        /// </summary>
        public bool Shared {
            get { return this.@shared; }
            set {
                this.@shared = value;
                // Turning Shared on or off with data present resizes the store to one series,
                // keeping only series 0.
                if (points != null)
                    this.SetSize(1, this.pointCount, true);
                }
            }
        }
    }
