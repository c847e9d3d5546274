using System;
using System.Drawing;
using System.Drawing.Printing;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>A title docked beside the chart (top by default).</summary>
	public class TitleDockable : Title
	{
		public TitleDockable() { }
		public TitleDockable(string text) : base(text) { }
	}

	/// <summary>The chart's titles, in the order they are docked.</summary>
	public class TitleCollection : LabelAwareCollection
	{
		public TitleCollection() : base(null, true, RepaintFlags.Layout) { }
		internal TitleCollection(IAmbient ambient) : base(ambient, true, RepaintFlags.Layout) { }

		protected override object NewItem() { return new TitleDockable(); }

		public new TitleDockable this[int index] { get { return (TitleDockable)base[index]; } }
		public int Add(TitleDockable title) { return base.Add(title); }
		public void AddRange(TitleDockable[] titles) { base.AddRange(titles); }

		protected override string GetLabel(int index) { return this[index].Text; }

		/// <summary>The title under a point the detector tests, or null.</summary>
		internal IUIObject HitTitles(MarkHitDetector detector, Rectangle[] margins)
		{
			return null;
		}
	}

	/// <summary>The panes of the chart (each its own plot with Y axes).</summary>
	public class PaneCollection : LabelAwareCollection
	{
		public PaneCollection() : base(null, true, RepaintFlags.Layout) { }
		internal PaneCollection(IAmbient ambient) : base(ambient, true, RepaintFlags.Layout) { }

		protected override object NewItem() { return new Pane(); }

		public new Pane this[int index] { get { return (Pane)base[index]; } }
		public int Add(Pane pane) { return base.Add(pane); }

		internal IUIObject HitPanes(MarkHitDetector detector, Rectangle[] margins, int x, int y, bool scrollBars)
		{
			return null;
		}
	}

	/// <summary>The X axes of the chart (the main one first).</summary>
	public class AxisCollection : LabelAwareCollection
	{
		public AxisCollection() : base(null, true, RepaintFlags.Layout) { }

		internal AxisCollection(IAmbient ambient, AxisX main) : base(ambient, false, RepaintFlags.Layout)
		{
			if (main != null)
				base.Add(main);
		}

		public new AxisX this[int index] { get { return (AxisX)base[index]; } }

		internal IUIObject HitAxes(MarkHitDetector detector, Rectangle[] margins, int x, int y, bool scrollBars)
		{
			return null;
		}
	}
}

namespace DravoTec.WinForms.Internal
{
	/// <summary>Page margins of the chart's printout.</summary>
	public class PrintMargins : Margins
	{
		public PrintMargins() { }
		public PrintMargins(int left, int right, int top, int bottom) : base(left, right, top, bottom) { }
		public PrintMargins(Margins margins) : base(margins.Left, margins.Right, margins.Top, margins.Bottom) { }
	}
}
