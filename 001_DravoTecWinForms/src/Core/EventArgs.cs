using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>What is under a point of the chart: the kind of object, its series and point.</summary>
	public class HitTestEventArgs : MouseEventArgs
	{
		readonly IHitTestElement element;

		public HitTestEventArgs(MouseEventArgs args, Control control, IHitTestElement hitInfo)
			: base(args.Button, args.Clicks, args.X, args.Y, args.Delta)
		{
			element = hitInfo;
			Control = control;
			Series = Point = -1;
			SeriesPointIndex sp = hitInfo == null ? null : hitInfo.ContextData as SeriesPointIndex;
			if (sp != null) {
				Series = sp.series;
				Point = sp.point;
			}
		}

		/// <summary>The kind of object hit.</summary>
		public HitType HitType { get { return element == null ? HitType.None : element.HitType; } }
		public int Series { get; private set; }
		public int Point { get; private set; }
		public object Object { get { return element; } }
		public Control Control { get; private set; }
		public bool Handled { get; set; }
		/// <summary>The location in the chart control's coordinates.</summary>
		public System.Drawing.Point AbsoluteLocation { get { return new System.Drawing.Point(X, Y); } }
		internal IHitTestElement Element { get { return element; } }
	}

	/// <summary>A value the user changed on the chart (dragging a point).</summary>
	public class PointLabelEventArgs : EventArgs
	{
		public PointLabelEventArgs(string text, int series, int point, Axis axis)
		{
			Text = text;
			Series = series;
			Point = point;
			Axis = axis;
		}

		public string Text { get; set; }
		public int Series { get; private set; }
		public int Point { get; private set; }
		public Axis Axis { get; private set; }
		public bool Handled { get; set; }
	}

	/// <summary>The tool tip shown for an object; handlers may change its text.</summary>
	public class GetTipEventArgs : EventArgs
	{
		public GetTipEventArgs() { }
		public GetTipEventArgs(string text, HitType hitType, int series, int point)
		{
			Text = text;
			HitType = hitType;
			Series = series;
			Point = point;
		}

		public string Text { get; set; }
		public HitType HitType { get; private set; }
		public int Series { get; private set; }
		public int Point { get; private set; }
	}

	/// <summary>Attributes of single points, by series and point (series -1 for every series).</summary>
	public class PointAttributesCollection
	{
		readonly Hashtable items = new Hashtable();
		readonly Chart chart;

		internal PointAttributesCollection(Chart chart) { this.chart = chart; }

		public int Count { get { return items.Count; } }

		/// <summary>The attributes of a point of every series.</summary>
		public PointAttributes this[int point] { get { return GetOrCreate(-1, point); } }

		/// <summary>The attributes of a point of a series.</summary>
		public PointAttributes this[int series, int point] { get { return GetOrCreate(series, point); } }

		/// <summary>The attributes of a point, created on first use.</summary>
		internal PointAttributes GetOrCreate(int series, int point)
		{
			long key = ((long)series << 32) | (uint)point;
			PointAttributes pa = (PointAttributes)items[key];
			if (pa == null) {
				pa = new PointAttributes { Ambient = chart, Series = series, Point = point };
				items[key] = pa;
			}
			return pa;
		}

		/// <summary>The attributes set for a point, or null when it has none.</summary>
		internal PointAttributes GetAttributes(int series, int point)
		{
			return (PointAttributes)(items[((long)series << 32) | (uint)point] ?? items[((long)-1 << 32) | (uint)point]);
		}

		public void Clear()
		{
			items.Clear();
			chart.Repaint(RepaintFlags.Invalidate);
		}
	}
}
