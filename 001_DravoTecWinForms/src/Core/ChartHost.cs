using System;
using System.Drawing;
using System.Windows.Forms;
using DravoTec.WinForms.Internal.Highlight;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// The child control that shows the chart's plot (inside the frame's bars): it paints
	/// through the chart's renderer, answers hit tests from the renderer's last layout, and
	/// passes the mouse on to the chart.
	/// </summary>
	public class ChartHost : Control, IHitTest, IHighlightSource
	{
		readonly Chart chart;

		internal ChartHost(Chart chart)
		{
			this.chart = chart;
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
		}

		internal Chart Chart { get { return chart; } }

		protected override void OnPaint(PaintEventArgs e)
		{
			chart.Renderer.Render(e.Graphics, ClientRectangle);
		}

		/// <summary>Shows the context menu of the object at a point.</summary>
		internal void ShowContextMenu(Point location, IUIObject uiObject, bool flag)
		{
			ICommandCollection commands = chart.Commands;
			if (commands != null && uiObject != null)
				commands.ShowCommandMenu(null, uiObject.GetCommandMenu(), chart, location, null, CommandMenuFlags.None, uiObject);
		}

		/// <summary>Repaints after a point changed; a layout change repaints all.</summary>
		internal void InvalidatePoint(int point, GalleryProp galleryProp, bool layout, bool repaint, int series)
		{
			if (layout || repaint)
				Invalidate();
		}

		/// <summary>Scrolls the plot area by an amount of points.</summary>
		internal void ScrollPlotArea(int amount, bool horizontal, bool relative)
		{
			Axis axis = horizontal ? (Axis)chart.AxisX : chart.AxisY;
			if (axis != null)
				axis.ScrollPosition = relative ? axis.ScrollPosition + amount : amount;
			Invalidate();
		}

		IHitTestElement IHitTest.HitTest(int x, int y)
		{
			return chart.Renderer.HitTest(x, y, ClientSize);
		}

		bool IHighlightSource.IsHighlight(Chart sender, Point p, HighlightEventArgs args)
		{
			IHitTestElement element = ((IHitTest)this).HitTest(p.X, p.Y);
			IHighlightObject ho = element as IHighlightObject;
			return ho != null && ho.IsHighlight(sender, element.ContextData, args);
		}

		void IHighlightSource.ResetMouse() { }

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			((IMouseEventSink)chart).MouseDown(new HitTestEventArgs(e, this, ((IHitTest)this).HitTest(e.X, e.Y)));
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			((IMouseEventSink)chart).MouseUp(new HitTestEventArgs(e, this, ((IHitTest)this).HitTest(e.X, e.Y)));
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			((IMouseEventSink)chart).MouseMove(new HitTestEventArgs(e, this, ((IHitTest)this).HitTest(e.X, e.Y)));
		}

		protected override void OnMouseClick(MouseEventArgs e)
		{
			base.OnMouseClick(e);
			((IMouseEventSink)chart).MouseClick(new HitTestEventArgs(e, this, ((IHitTest)this).HitTest(e.X, e.Y)));
		}

		protected override void OnMouseDoubleClick(MouseEventArgs e)
		{
			base.OnMouseDoubleClick(e);
			((IMouseEventSink)chart).MouseDoubleClick(new HitTestEventArgs(e, this, ((IHitTest)this).HitTest(e.X, e.Y)));
		}
	}
}
