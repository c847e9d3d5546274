/*
 * Hides several inherited Control members behind fixed values, maps a point to a hit-test result,
 * and exposes the chart's own mouse, URL, tip and data-change events. Text, BackgroundImage,
 * BackgroundImageLayout and ContextMenuStrip return fixed values and throw NotSupportedException
 * on set; AutoSize ignores its setter. HitTest chooses a hit-test source from chartHost or from
 * the child control under the point, shifting coordinates into that child's space. Each event's
 * add and remove accessors are synchronized. Its raising method calls handlers only when
 * AllowEvents is true. Dispose releases bitmaps and unhooks a BackColorChanged handler from
 * backColorSource.
 */
using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.UI;
using Microsoft.Win32;
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Drawing.Text;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Policy;
using System.Windows.Forms;

namespace DravoTec.WinForms
{
	/// <include file='doc.xml' path='doc/class[@name="Chart"]/*' />
	public partial class Chart: 
		Control, 
		IDeserializationCallback, IFrameClient, IAdornmentHost, IContainerX, 
		IDualData, IDataAmbient, IPaintDCHost,
		IPersistable, ISerializable, ISupportInitialize, IChartComponent
	{
		#region Public API
		#region Properties

		/// <exclude />/// <include file='doc.xml' path='doc/class[@name="Chart"]/prop[@name="Text"]/*' />
		[
			Browsable(false),
			Bindable(false),
			EditorBrowsable(EditorBrowsableState.Never), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override string Text
		{
			get
			{
				// Text is always empty and cannot be set, because chart text comes from Titles. (A
				// null text makes the X11 window creation under Mono fail.)
				return string.Empty;
			}
			set
			{
				throw new NotSupportedException("Use Titles property instead.");
			}
		}
		/// <exclude />
		[
			EditorBrowsable(EditorBrowsableState.Never), 
			Browsable(false), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override Image BackgroundImage
		{
			// Always null, so nothing reads a base background image from this control.
			get { return null; }
			set
			{
				throw new NotSupportedException("Use Background property to set an ImageBackground object.");
			}
		}
		/// <exclude />
		[
			Browsable(false),
			EditorBrowsable(EditorBrowsableState.Never),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override ImageLayout BackgroundImageLayout
		{
			// Always None, matching the null BackgroundImage.
			get { return ImageLayout.None; }
			set
			{
				throw new NotSupportedException("Use Background property to set an ImageBackground object.");
			}
		}

		private static readonly object eventsLock = new object();

		/// <exclude />
		[
			EditorBrowsable(EditorBrowsableState.Never), Browsable(false), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override bool AutoSize
		{
			get
			{
				// AutoSize always reports true and the empty setter discards any assigned value.
				return true;
			}
			set
			{
			}
		}
		/// <exclude />
		[
			EditorBrowsable(EditorBrowsableState.Never), Browsable(false), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override ContextMenuStrip ContextMenuStrip
		{
			get
			{
				// Always null; menu commands come from elsewhere, so no base context menu strip is
				// attached here.
				return null;
			}
			set
			{
				throw new NotSupportedException("Use Commands property instead.");
			}
		}
		#endregion

		#region Methods

		/// <include file='doc.xml' path='doc/method[@name="Chart.HitTest(System.Int32,System.Int32,System.Boolean)"]/*' />
		public HitTestEventArgs HitTest(int x, int y, bool absoluteLocation)
		{
			// to be used by GetChildAtPoint 
			Point pt;

			// The synthesized mouse arguments and the chosen control are handed back together with
			// the hit element.
			MouseEventArgs args;
			Control control;

			control = null;
			// With relative coordinates x and y are used unchanged and chartHost becomes the
			// reported control.
			if (absoluteLocation == false)
				control = chartHost;
			else
			{
				pt = new Point(x, y);
				// GetChildAtPoint can throw SecurityException under restricted permissions. It is
				// swallowed, leaving control null, so the hit test falls back to chartHost with
				// unshifted coordinates.
				try
				{
					control = GetChildAtPoint(pt);
				}
				catch (SecurityException)
				{
				}

				// Converts to the child's own coordinates: a point (150, 80) over a child at Left
				// 100, Top 20 becomes (50, 60).
				if (control != null)
				{
					x -= control.Left;
					y -= control.Top;
				}
			}
			// Left button, one click, zero wheel delta, carrying the possibly shifted coordinates.
			args = new MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, x, y, 0);
            DravoTec.WinForms.Internal.IHitTest source;
            // A control implementing IHitTestClient supplies its own hit-test source; any other
            // control, or null, falls back to chartHost.
            IHitTestClient client = control as IHitTestClient;
            if (client != null)
                source = client.GetHitTestSourceForClient();
            else
                source = chartHost;
            IHitTestElement hitInfo = source.HitTest(x, y);
			return new HitTestEventArgs(args, control, hitInfo);
		}

		/// <include file='doc.xml' path='doc/method[@name="Chart.HitTest(System.Int32,System.Int32)"]/*' />
		public HitTestEventArgs HitTest(int x, int y)
		{
			// The two-argument form treats coordinates as already relative, as absoluteLocation
			// false does.
			return HitTest(x, y, false);
		}
        #endregion
        /// <include file='doc.xml' path='doc/method[@name="Chart.UpdateSizeNow"]/*' />
        public void UpdateSizeNow()
        {
            OnSizeChanged();
        }

		/// <include file='doc.xml' path='doc/method[@name="Chart.ShowPropertiesDialog(System.Object,System.Int32)"]/*' />
		public bool ShowPropertiesDialog(object context, int pageNumber)
		{
			// A context that is not an IUIObject is passed as null; the property frame's resources
			// are loaded by GetResources.
			return ControlFactory.ShowPropertiesDialog(
				chartHost, this, context as IUIObject, 
				pageNumber, GetResources("UI.PropertyFrame", typeof(ResourceSetOptimized))
				);
		}

		/// <exclude />
		public new bool Focus()
		{
			// Returns false instead of propagating a SecurityException raised by base.Focus.
			try
			{
				return base.Focus();
			}
			catch (SecurityException)
			{
				return false;
			}
		}

		/// <exclude />
		public override void Refresh()
		{
			// Series and data updates are flagged and the control invalidated first, so the
			// synchronous repaint forced by base.Refresh draws the updated data.
			Repaint(RepaintFlags.UpdateSeries | RepaintFlags.UpdateData | RepaintFlags.Invalidate);
			base.Refresh();
		}
        #region Protected methods and related events
        #region Protected methods

        /// <exclude />
        protected override void Dispose(bool disposing)
		{
			// Release the managed resources you added in
			// this derived class here.
			if (disposing)
				DisposeBitmaps();
			// Unhooking happens whether or not disposing is true, so the source no longer holds
			// the chart's handler; bitmaps are released only when disposing.
			if (backColorSource != null)
			{
				backColorSource.BackColorChanged -= backColorChangedHandler;
				backColorSource = null;
			}
			base.Dispose(disposing);
		}
		/// <exclude />
		protected override void OnFontChanged(System.EventArgs e)
		{
			// A font change is handled as a configuration change repaint rather than through
			// base.OnFontChanged.
			Repaint(RepaintFlags.ConfigChanged);
		}
		#endregion

		#region Protected events

		// ProcessUrl event

		/// <exclude />
		public event ProcessUrlEventHandler ProcessUrl
		{
			// Synchronized add and remove lock on the instance, so concurrent subscriptions cannot
			// lose a delegate during Delegate.Combine or Delegate.Remove.
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { processUrlHandler = (ProcessUrlEventHandler)Delegate.Combine(processUrlHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { processUrlHandler = (ProcessUrlEventHandler)Delegate.Remove(processUrlHandler, value); }
		}
		/// <exclude />
		protected internal void OnProcessUrl(IUIObject uiObject)
		{
			// Handlers run only while AllowEvents is true; otherwise the event is silently
			// dropped.
			if (AllowEvents)
				if (processUrlHandler != null)
					processUrlHandler(this, new ProcessUrlEventArgs((uiObject)));
		}

		// MouseClick event

		/// <exclude />
		public event HitTestEventHandler MouseClick
		{
			// This MouseClick uses HitTestEventHandler and hides Control.MouseClick, so code
			// holding a Chart reference receives hit-test data while Control-typed references
			// reach the base event.
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { mouseClickHandler = (HitTestEventHandler)Delegate.Combine(mouseClickHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { mouseClickHandler = (HitTestEventHandler)Delegate.Remove(mouseClickHandler, value); }
		}
		/// <exclude />
		protected internal void OnMouseClick(HitTestEventArgs args)
		{
			// Overloads the base OnMouseClick by parameter type; callers passing HitTestEventArgs
			// reach this chart event, not the inherited one.
			if (AllowEvents)
				if (mouseClickHandler != null)
					mouseClickHandler(this, args);
		}

		// MouseDoubleClick event

		/// <exclude />
		public event HitTestEventHandler MouseDoubleClick
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { mouseDoubleClickHandler = (HitTestEventHandler)Delegate.Combine(mouseDoubleClickHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { mouseDoubleClickHandler = (HitTestEventHandler)Delegate.Remove(mouseDoubleClickHandler, value); }
		}
		/// <exclude />
		protected internal void OnMouseDoubleClick(HitTestEventArgs args)
		{
			// Same AllowEvents gate as the other mouse raisers.
			if (AllowEvents)
				if (mouseDoubleClickHandler != null)
					mouseDoubleClickHandler(this, args);
		}

		// MouseDown event

		/// <exclude />
		public event HitTestEventHandler MouseDown
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { mouseDownHandler = (HitTestEventHandler)Delegate.Combine(mouseDownHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { mouseDownHandler = (HitTestEventHandler)Delegate.Remove(mouseDownHandler, value); }
		}
		/// <exclude />
		protected internal void OnMouseDown(HitTestEventArgs args)
		{
			// Mouse down, up and move follow the same gated pattern as click.
			if (AllowEvents)
				if (mouseDownHandler != null)
					mouseDownHandler(this, args);
		}

		// MouseUp event

		/// <exclude />
		public event HitTestEventHandler MouseUp
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { mouseUpHandler = (HitTestEventHandler)Delegate.Combine(mouseUpHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { mouseUpHandler = (HitTestEventHandler)Delegate.Remove(mouseUpHandler, value); }
		}
		/// <exclude />
		protected internal void OnMouseUp(HitTestEventArgs args)
		{
			if (AllowEvents)
				if (mouseUpHandler != null)
					mouseUpHandler(this, args);
		}

		// MouseMove event

		/// <exclude />
		public event HitTestEventHandler MouseMove
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add { mouseMoveHandler = (HitTestEventHandler)Delegate.Combine(mouseMoveHandler, value); }
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove { mouseMoveHandler = (HitTestEventHandler)Delegate.Remove(mouseMoveHandler, value); }
		}
		/// <exclude />
		protected internal void OnMouseMove(HitTestEventArgs args)
		{
			// MouseMove handlers receive the hit element for each move, using the same gate.
			if (AllowEvents)
				if (mouseMoveHandler != null)
					mouseMoveHandler(this, args);
		}
		#endregion
		#endregion
        #region Public events

        // DataChangedByUser event

        /// <exclude />
        public event PointLabelEventHandler DataChangedByUser
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{
				dataChangedByUserHandler = (PointLabelEventHandler)Delegate.Combine(dataChangedByUserHandler, value);
			}
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				dataChangedByUserHandler = (PointLabelEventHandler)Delegate.Remove(dataChangedByUserHandler, value);
			}
		}
		/// <exclude />
		protected internal void OnDataChangedByUser(PointLabelEventArgs e)
		{
			// Raised with point label arguments when the user edits data, gated like the mouse
			// events.
			if (AllowEvents)
				if (dataChangedByUserHandler != null)
					dataChangedByUserHandler(this, e);
		}

		// GetTip event


		/// <exclude />
		public event GetTipEventHandler GetTip
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{
				getTipHandler = (GetTipEventHandler)Delegate.Combine(getTipHandler, value);
			}
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				getTipHandler = (GetTipEventHandler)Delegate.Remove(getTipHandler, value);
			}
		}
		/// <exclude />
		protected internal void OnGetTip(GetTipEventArgs e)
		{
			// Handlers receive the same GetTipEventArgs instance the caller passed in.
			if (AllowEvents)
				if (getTipHandler != null)
					getTipHandler(this, e);
		}

		// Highlighting event

		/// <exclude />
		public event HighlightingEventHandler Highlighting
		{
			// The handler list lives on highlightAttributes rather than in a chart field, and no
			// AllowEvents check is applied here.
			add { highlightAttributes.Highlighting += value; }
			remove { highlightAttributes.Highlighting -= value; }
		}
        #endregion
    #endregion
    #region <exclude />
        /// <summary>
        /// Groups flags, series and point attributes, and series and point labels into one object.
        /// </summary>
        private class ChartState
		{
			public MultiFlag flags;

			public SeriesAttributesCollection seriesAttributes;
			public PointAttributesCollection pointAttributes;

			public ILabelCollection seriesLabels;
			public ILabelCollection pointLabels;
		}
		#endregion
	}
}
