using System;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>
	/// Defines the real-time chart settings.
	/// </summary>
	public class RealTimeSettings : Internal.IPersistable
	{
		Internal.IDataEx _data;
		Internal.IDataAmbient _ambient;
		Line _loopMarker;
		int _bufferSize;
		RealTimeMode _mode;

		int _head;
		int _added;
		int _dataOffset;
		int _labelOffset;
		RealTimeFlags _iFlags;
		int _basePoints;

		/// <summary>
		/// Initializes new instance
		/// </summary>
		public RealTimeSettings()
		{
		}

		internal RealTimeSettings(DataValues data)
		{
			Attach(data);
		}

		internal void Attach(DataValues data)
		{
			_data = data;
			_ambient = data.Ambient;
		}

		void Internal.IPersistable.Serialize(bool saving, Internal.IPersistBase archive)
		{
			archive.Serialize("BufferSize", ref _bufferSize);
			archive.Serialize("BufferHead", ref _head);
			archive.Serialize("AddedPoints", ref _added);
			archive.Serialize("DataOffset", ref _dataOffset);
			archive.Serialize("LabelOffset", ref _labelOffset);
			_mode = (RealTimeMode)archive.Serialize("Mode", _mode, RealTimeMode.Scroll);
			_iFlags = (RealTimeFlags)archive.Serialize("Flags", _iFlags, RealTimeFlags.None);
			_loopMarker = (Line)archive.Serialize("LoopMarker", _loopMarker, "Line");
		}

		internal void ResetBuffer()
		{
			_head = 0;
			_labelOffset = _dataOffset = 0;
			if((_iFlags & RealTimeFlags.TreeMode) != 0 && (_iFlags & RealTimeFlags.ExtendBuffer) == 0)
				_data.ShiftData(_added);
			_iFlags &= ~RealTimeFlags.ExtendBuffer;
		}

		/// <summary>
		/// With absolute false, this maps a logical index onto the circular buffer. Example: head
		/// 3, size 5, index 4 gives (4 + 3) % 5 = 2. A buffer size of 0 throws
		/// DivideByZeroException here.
		/// </summary>
		internal int GetBufferIndex(int index, bool absolute)
		{
			if(absolute)
				return index;

			return (index + _head) % _bufferSize;
		}

		/// <summary>
		/// A zero buffer size means no circular buffer, so the index is shifted past the points
		/// that existed before BeginAddData.
		/// </summary>
		internal int GetPointIndex(int index)
		{
			int res;

			if(_bufferSize == 0)
				return index + _basePoints;

			bool bufferFull =
				(_iFlags & RealTimeFlags.ExtendBuffer) != 0;

			// Folds the index into the buffer so any added-point count maps to a slot.
			index %= _bufferSize;

			if((_iFlags & RealTimeFlags.ListMode) != 0)
			{
				// Before the buffer wraps, appended values follow the points that were there
				// before BeginAddData, in the order given.
				res = bufferFull ? index : _basePoints + index;
			}
			else if((_iFlags & RealTimeFlags.TreeMode) != 0 && bufferFull)
			{
				// Inserted values fill backwards from the buffer end. Example: size 10, index 2
				// gives slot 7.
				res = _bufferSize - index - 1;
				if(res < 0)
					res += _bufferSize;
			}
			else
				res = index;
				
			return GetBufferIndex(res, false);
		}

		/// <summary>
		/// Gets a value indicating whether new values are being added right now.
		/// </summary>
        internal bool AddingValues
		{
			get {return (_iFlags & (RealTimeFlags.TreeMode | RealTimeFlags.ListMode)) != 0;}
		}

		/// <summary>
		/// Gets a current buffer position.
		/// </summary>
		internal int BufferHead { get { return _head; } }

        /// <summary>
		/// Gets a number of points that is counted from the first point that was ever added.
		/// </summary>
        internal int DataOffset
		{
            get { return _dataOffset; }
        }

		/// <summary>
		/// Gets the offset of the labels, counted from the first point that was ever added.
		/// </summary>
        internal int LabelOffset
		{
			get { return _labelOffset; }
		}

		/// <summary>
		/// Gets or sets a maximum number of points that can be stored in a buffer.
		/// </summary>
        public int BufferSize
		{
			get {return _bufferSize;}
			// Changing the size discards all data, keeping the series count and truncating points
			// to the new size.
			set
			{
				_bufferSize = value;

				// Reset all real-time settings.
				int series = _data.Series;
				int points = _data.Points;

				// Update is suspended so clearing and resizing trigger a single refresh.
				_data.SuspendUpdate();
				_data.Clear();
				_data.Series = series;
				_data.Points = Math.Min(points, _bufferSize);
				_data.ResumeUpdate();

				InvalidateChart(RepaintFlags.InvalidateData | RepaintFlags.DisableAnimation | RepaintFlags.FullPoints);
			}
		}
		void InvalidateChart(RepaintFlags flags)
		{
			if(_ambient != null)
				_ambient.Repaint(flags);
		}

		/// <summary>Gets or sets a mode of displaying new values added to the data buffer.
		/// </summary>
		public RealTimeMode Mode
		{
			get {return _mode;}
			set
			{
				_mode = value;
				InvalidateChart(RepaintFlags.DisableAnimation);
			}
		}

		/// <summary>
		/// Gets line indicator that specifies a loop position in RealTimeMode.Loop mode.
		/// </summary>
		public Line LoopMarker
		{
			get
			{
				if(_loopMarker == null)
					_loopMarker = new Line(_ambient, ElementColor.RealTimeLoopMarker);
				return _loopMarker;
			}
		}

        /// <summary>
        /// Gets a value indicating whether buffer is full.
        /// </summary>
        public bool IsBufferFull
        {
            get {return (_iFlags & RealTimeFlags.ExtendBuffer) != 0;}
        }

		/// <summary>
		/// Gets or sets a value indicating whether fast scrolling is enabled.
		/// </summary>
        public bool FastScroll
        {
            get {return (_iFlags & RealTimeFlags.FastScroll) != 0;}
            set
            {
                if(value)
                    _iFlags |= RealTimeFlags.FastScroll;
                else
                    _iFlags &= ~RealTimeFlags.FastScroll;
                InvalidateChart(RepaintFlags.DisableAnimation | RepaintFlags.ImmediateScrolling);
            }
        }

		/// <summary>
		/// Starts adding values procedure.<br></br>
		/// Use EndAddData method to finish adding data and display all changes to screen.
		/// </summary>
		/// <param name="points">Points count.</param>
		/// <param name="action">Action.</param>
		public void BeginAddData(int points, RealTimeAction action)
		{
			if( AddingValues )
				throw new InvalidOperationException("BeginAddData and EndAddData must be called in pairs");

			_iFlags |= action == RealTimeAction.Append ? RealTimeFlags.ListMode : RealTimeFlags.TreeMode;

			// Remembers the point count before this batch. GetPointIndex uses it when there is no
			// buffer.
			_basePoints = _data.Points;
			_added = points;
			points += _basePoints;

			// Exceeding a nonzero buffer size caps the point count and sets ExtendBuffer, which
			// marks the buffer as full and wrapping.
			if(_bufferSize != 0 && points > _bufferSize)
			{
                _iFlags |= RealTimeFlags.ExtendBuffer;
				points = _bufferSize;
			}

			_data.Points = points;
			_data.SuspendUpdate();
		}

		/// <summary>
		/// Completes adding values procedure.<br></br>
		/// Use it to update the chart area with all new additional values.
		/// </summary>
		/// <param name="scrollLabels">Indicates whether to scroll labels on axis along with values.</param>
		/// <param name="scrollToEnd">Sets scroll position to show the newly added data.</param>
		public void EndAddData(bool scrollLabels, bool scrollToEnd)
		{
			if(!AddingValues)
				throw new InvalidOperationException("BeginAddData and EndAddData must be called in pairs");

			// The flags are read before they are cleared further down.
			var bufferFull = (_iFlags & RealTimeFlags.ExtendBuffer) != 0;
			var listMode = (_iFlags & RealTimeFlags.ListMode) != 0;
			// Keeps the head from before the batch, because Loop mode in append invalidates
			// starting from the old head.
			var head = _head;

			// Update _head.
			if(bufferFull)
			{
				// Appending moves the head forward by the number added. Inserting moves it
				// backward, and bufferSize is added to keep the operand non-negative. Example:
				// head 1, size 5, added 3 gives (1 + 5 - 3) % 5 = 3.
				if(listMode)
					_head = (head + _added) % _bufferSize;
				else
					_head = (head + _bufferSize - _added % _bufferSize) % _bufferSize;
			}

			var invalidate = true;
			var axisX = _ambient.GlobalAttributes.axisX;
			// Partial invalidation or scrolling applies only when the axis scrolls or the buffer
			// wrapped. Otherwise the whole chart is repainted.
			if(axisX.ScrollSize != 0 || bufferFull)
			{
				invalidate = false;
				if(_mode == RealTimeMode.Loop)
				{
					// Update data labels.
					var acc = 0;
					// Markers extend beyond their point, so the invalidated area is widened by the
					// marker size plus the loop marker width, or plus 1 when no loop marker
					// exists.
					if((_ambient.GlobalAttributes.typeProp & GalleryProp.Marker) != 0)
					{
						acc = _ambient.GlobalAttributes.markerSize;
						if(_loopMarker != null)
							acc += _loopMarker.Width;
						else
							acc++;
					}

					int index = listMode ? head : _head;
					for(int i = 0; i < _added; i++)
					{
						_ambient.InvalidatePoint(index, _ambient.GlobalAttributes.typeProp, true, scrollLabels, acc);
						index = _bufferSize != 0 ? (index + 1) % _bufferSize : index + 1;
					}
				}
				else if(bufferFull)
				{
					// The offset counts points that have scrolled out since the first point was
					// added.
					_dataOffset += _added;
					if(listMode)
						_ambient.ScrollPlotArea(_added, scrollLabels, false);
					else
						_ambient.ScrollPlotArea(-_added, scrollLabels, false);

					// Labels follow the data offset only when they scroll with the values.
					if(scrollLabels)
						_labelOffset = _dataOffset;

					if(scrollToEnd)
						axisX.ScrollPosition = listMode ? axisX.ScrollSize : 0;
				}
				else if(scrollToEnd)
				{
					// The buffer is not yet full here, so the scroll size does not yet include the
					// new points. This branch also requests a full invalidate.
					axisX.ScrollPosition = listMode ? axisX.ScrollSize + _added : 0;
					invalidate = true;
				}
			}

			// Clearing these flags closes the Begin/End pair and makes AddingValues false.
			_iFlags &= ~(RealTimeFlags.ListMode | RealTimeFlags.TreeMode);
			_added = 0;
			_data.ResumeUpdate();

			if(invalidate)
				InvalidateChart(RepaintFlags.DisableAnimation | RepaintFlags.PreservePoints);
			else
				InvalidateChart(RepaintFlags.None);
		}
	}

    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	[System.ComponentModel.DisplayName("Data")]
    public class RandomData : Internal.IPersistable
    {
		DataValues _values;
		RandomDataStyles _styles;

		public RandomData()
		{
		}

		internal RandomData(DataValues values)
		{
			_values = values;
		}

        bool DesignMode { get { return  _values.Ambient.DesignMode; } }

		/// <summary>
		/// Generate another set of random data and redraw a chart.
		/// </summary>
		public void Update()
		{
			Update(0, 0, Internal.RandomFlags.Invalidate);
		}

		void Update(int series, int points, Internal.RandomFlags flags)
		{
			if((_styles & RandomDataStyles.Disabled) != 0)
				return;

			_values.UpdateDataOrAddArrays(series, points, flags);
		}

		internal void Attach(DataValues a)
		{
			_values = a;
		}

		/// <summary>
		/// Returns a string representation of the object.
		/// </summary>
		/// <returns>A string representation of the object.</returns>
		public override string ToString()
		{
			return "Data Settings";
		}

		/// <summary>
		/// Gets or sets a file with data that will be used to generate the random data.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(null)]
		[System.ComponentModel.Browsable(false)]
		public string File
		{
			get {return _values.RandomDataFile;}
			set {_values.RandomDataFile = value;}
		}

		/// <summary>
		/// Gets or sets the number of series.
		/// </summary>
		/// <value>The number of series</value>
		[System.ComponentModel.NotifyParentProperty(true)]
		[Internal.SfxDescription("Data.Series")]
		[System.ComponentModel.DefaultValue(3)]
		public int Series
		{
			get {return _values.Series;}
			set {Update(value, 0, Internal.RandomFlags.Invalidate);}
		}

		/// <summary>
		/// Gets or sets the number of points.
		/// </summary>
		/// <value>Number of points (or arguments)</value>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(10)]
		[Internal.SfxDescription("Data.Points")]
		public int Points
		{
			get {return _values.Points;}
			set {Update(0, value, Internal.RandomFlags.Invalidate);}
		}

		/// <summary>
		/// Gets or sets random data style.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.DefaultValue(RandomDataStyles.None)]
		public RandomDataStyles Style 
		{
			get {return _styles;}
			set 
			{
				var oldStyle = _styles;
				_styles = value;
				// XOR isolates the changed bits. If only the Disabled bit toggled, no regeneration
				// is done.
				if((_styles ^ oldStyle) == RandomDataStyles.Disabled)
					return;

				Update(0,0, Internal.RandomFlags.Invalidate);
			}
		}

		/// <summary>
		/// Gets or sets the zooming factor that is used to optimize performance for large-data sets
		/// and to ensure that the chart area is not cluttered. Values from 0.0 to 1.0.
		/// </summary>
		[Internal.SfxDescription("Data.CompactedBy")]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(0.0)]
		public double CompactedBy
		{
			get {return _values.CompactedBy;}
			set {_values.CompactedBy = value;}
		}
		
		/// <summary>
		/// Sets random data series, points and generating styles to default values.
		/// </summary>
		public void Reset()
		{
			_styles = RandomDataStyles.None;
			// Three series and ten points match the DefaultValue attributes on Series and Points.
			Update(3, 10, Internal.RandomFlags.Invalidate);
		}

		void Internal.IPersistable.Serialize(bool saving, Internal.IPersistBase archive)
		{
			_styles = (RandomDataStyles)archive.Serialize("RandomDataStyles", _styles, RandomDataStyles.None);
		}
	}
}
