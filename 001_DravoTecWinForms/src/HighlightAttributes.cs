/*
 * Tracks the chart's hover highlight: mouse events from highlight sources become a current
 * resolver and mode, listeners hear about each change through the Highlighting and Highlighted
 * events, and ApplyHighlight later styles highlighted items from gallery and point attributes. A
 * hover takes effect only after enough consecutive hover events, as set by Speed, and moving onto
 * nothing, leaving the source or a cleared hit test drops it again. User switches and transient
 * mouse state share one flags field, whose low three bits are also merged into the mode. Lock
 * suspends mouse tracking while its count is above zero, which HighlightItem uses to hold a
 * programmatic highlight until ClearHighlight releases it.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;

#pragma warning disable 1591
namespace DravoTec.WinForms {
	
	/// <summary>
	/// The expandable converter lets a property grid show these settings as nested properties under
	/// the chart.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public sealed class HighlightAttributes : System.IDisposable, DravoTec.WinForms.Internal.Highlight.IHighlightManager, DravoTec.WinForms.Internal.IPersistable, DravoTec.WinForms.Internal.IRequiresAmbient {
	
		/// <summary>
		/// Dimmed2 and Url2 occupy the low three bits, which SetHighlight, ClearHighlightCore and
		/// RefreshHighlightModes copy straight into the highlight mode with "flags &amp; 7". The
		/// other bits are either user settings or transient mouse-tracking state.
		/// </summary>
		[FlagsAttribute]
		private enum HighlightFlags {
			Dimmed2 = 2,
			Url2 = 4,
			MouseCaptured = 0x100,
			Ignoring = 0x200,
			Hovered = 0x400,
			Enabled2 = 0x800,
			Transitioning = 0x1000,
			SkipPointAttributes = 0x2000,
			/// <summary>
			/// Only these bits are handed to the persister: Dimmed2, MouseCaptured, Enabled2 and
			/// SkipPointAttributes.
			/// </summary>
			PersistedMask = 0x2902,
			/// <summary>
			/// Dimmed2 | MouseCaptured | Enabled2, so a new instance is enabled, dimmed and already
			/// tracking the mouse.
			/// </summary>
			DefaultFlags = 0x902,
		}
	
		// Fields
		private DravoTec.WinForms.Internal.Highlight.HighlightModes mode = 0;
		private HighlightSpeed speed = HighlightSpeed.Normal;
		/// <summary>
		/// MouseCaptured means mouse events are processed, and it is cleared while locked or
		/// disabled. Ignoring, Hovered and Transitioning change as the mouse moves.
		/// </summary>
		private HighlightFlags flags = HighlightFlags.DefaultFlags;
		/// <summary>
		/// The first source entered while Ignoring is set; entering a different source ends the
		/// ignoring.
		/// </summary>
		private DravoTec.WinForms.Internal.Highlight.IHighlightSource ignoredSource = null;
		private Chart chart = null;
		/// <summary>
		/// Nesting count for Lock, with a positive value meaning mouse tracking is suspended.
		/// </summary>
		private int lockCount = 0;
		/// <summary>
		/// The resolver of the current highlight, which is null once the highlight has been
		/// cleared.
		/// </summary>
		private DravoTec.WinForms.Internal.Highlight.IHighlightResolver resolver = null;
	
		/// <summary>
		/// Consecutive hover events since the last move or leave, compared against Speed.
		/// </summary>
		private int hoverCount = 0;
		private PointAttributes pointAttributes;
		private PointAttributes galleryAttributes;
		/// <summary>
		/// The gallery and mode that galleryAttributes was fetched for, so that a change in either
		/// triggers a new fetch.
		/// </summary>
		private Gallery lastGallery;
		private DravoTec.WinForms.Internal.Highlight.HighlightModes lastMode;
		private DravoTec.WinForms.Internal.Highlight.HighlightEventHandler highlighted;
		private HighlightingEventHandler highlighting;
	
		// Methods
		public HighlightAttributes() : this(null) {
		}
		
		// Methods
		internal HighlightAttributes(Chart chart) {
			this.chart = chart;
		}
		
		// Methods
		private void ResetGalleryAttributes() {
			this.galleryAttributes = null;
			// -1 serves as a sentinel no real gallery matches, so the next ApplyHighlight fetches
			// gallery attributes again.
			this.lastGallery = (Gallery)(-1);
		}
		
		// Methods
		void System.IDisposable.Dispose() {
			// Point attributes are created lazily by the PointAttributes getter, so there may be
			// nothing to dispose.
			if (this.pointAttributes != null) {
				((System.IDisposable)this.pointAttributes).Dispose();
			}
			this.ResetGalleryAttributes();
		}
		
		// Methods
		void DravoTec.WinForms.Internal.IPersistable.Serialize(bool saving, DravoTec.WinForms.Internal.IPersistBase persist) {
			// Transient bits are masked out before the flags go to the persister, and whatever it
			// returns replaces the whole flags field.
			flags = (HighlightFlags)persist.Serialize("Flags", flags & HighlightFlags.PersistedMask, HighlightFlags.DefaultFlags);
			speed = (HighlightSpeed)persist.Serialize("Speed", speed, HighlightSpeed.Normal);
			this.pointAttributes = (PointAttributes)persist.Serialize("PointAttributes", this.pointAttributes, (string)null, default(DravoTec.WinForms.Internal.ObjFlags));
		}
		
		// Methods
		void DravoTec.WinForms.Internal.IRequiresAmbient.SetAmbient(DravoTec.WinForms.Internal.IAmbient ambient) {
			// Any ambient that is not a Chart leaves chart null.
			chart = ambient as Chart;
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.HighlightItem(object sender, DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args) {
			this.SetHighlight(sender, args, true);
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.OnMouseMove(int x, int y, DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			// With tracking suspended by Lock or Enabled = false, movement changes nothing.
			if ((flags & HighlightFlags.MouseCaptured) == 0) {
				return;
			}
			bool resetMouse = false;
			// A hover that was swallowed after Ignore still asks the source to restart its hover
			// timer on the next move.
			if ((flags & HighlightFlags.Hovered) != 0) {
				flags &= ~HighlightFlags.Hovered;
				resetMouse = true;
			}
			// Any movement restarts the hover count, so Speed counts hovers without motion in
			// between.
			this.hoverCount = 0;
			if (IsHighlighting) {
				DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args = new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs();
				// A hit test at the new position that finds nothing drops the highlight.
				if (!source.IsHighlight(chart, new System.Drawing.Point(x, y), args)) {
					this.ClearHighlightCore(source, false);
					resetMouse = true;
				}
				else if (!resolver.Equals(args.Resolver)) {
					// Moving onto a different item switches at once only when its mode asks for
					// Immediate; otherwise the highlight is dropped and must be earned again by
					// hovering.
					if ((args.Mode & DravoTec.WinForms.Internal.Highlight.HighlightModes.Immediate) != 0) {
						this.SetHighlight(source, args, false);
					}
					else {
						this.ClearHighlightCore(source, false);
						resetMouse = true;
					}
				}
			}
			if (resetMouse) {
				source.ResetMouse();
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.OnMouseHover(object sender, DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			if ((flags & HighlightFlags.MouseCaptured) == 0) {
				return;
			}
			// While the chart holds mouse capture, for example during a drag, hovers are not
			// counted.
			if (chart.Capture) {
				return;
			}
			this.hoverCount++;
			// Each hover below the threshold restarts the source's hover timer. With (int)speed
			// equal to 3, the first two hovers only reset, and the third one hit-tests.
			if (this.hoverCount < (int)speed) {
				source.ResetMouse();
				return;
			}
			if ((flags & HighlightFlags.Ignoring) == 0) {
				// The cursor's screen position is converted to the sender control's client
				// coordinates for the hit test.
				System.Drawing.Point point = ((System.Windows.Forms.Control)sender).PointToClient(System.Windows.Forms.Control.MousePosition);
				DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args = new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs();
				if (source.IsHighlight(chart, point, args)) {
					this.SetHighlight(source, args, false);
				}
				else {
					this.ClearHighlightCore(source, false);
					source.ResetMouse();
				}
			}
			else {
				// After Ignore, one full hover is swallowed: it only ends ignoring and marks
				// Hovered so that the next move resets the mouse.
				flags &= ~HighlightFlags.Ignoring;
				flags |= HighlightFlags.Hovered;
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.OnMouseLeave(DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			if ((flags & HighlightFlags.MouseCaptured) == 0) {
				return;
			}
			this.hoverCount = 0;
			this.ClearHighlightCore(source, false);
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.OnMouseEnter(DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			// Entering a source matters only while Ignore is in effect.
			if ((flags & HighlightFlags.Ignoring) == 0) {
				return;
			}
			if (ignoredSource == null) {
				ignoredSource = source;
				return;
			}
			// Re-entering the same source keeps ignoring; moving into another source ends it.
			if (ignoredSource != source) {
				flags &= ~HighlightFlags.Ignoring;
				ignoredSource = null;
			}
		}
		
		DravoTec.WinForms.Internal.Highlight.IHighlightResolver IHighlightManager.Resolver
		{
			get {
				return resolver;
			}
		}
		
		// Methods
		HighlightState DravoTec.WinForms.Internal.Highlight.IHighlightManager.GetState(DravoTec.WinForms.Internal.Highlight.HighlightType type, object item) {
			// With no current highlight, everything reports Normal.
			if (resolver == null) {
				return HighlightState.Normal;
			}
			return resolver.GetState(type, item);
		}
		
		// Methods
		DravoTec.WinForms.Internal.Highlight.Highlightable DravoTec.WinForms.Internal.Highlight.IHighlightManager.CanHighlight(DravoTec.WinForms.Internal.Highlight.HighlightType type, object item) {
			// With no current highlight, nothing can be highlighted.
			if (resolver == null) {
				return DravoTec.WinForms.Internal.Highlight.Highlightable.No;
			}
			return resolver.CanHighlight(type, item);
		}
		
		DravoTec.WinForms.Internal.Highlight.HighlightModes IHighlightManager.Mode
		{
			get {
				return mode;
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.ApplyHighlight(DravoTec.WinForms.Internal.AttributesBase target) {
			// Gallery-specific highlight attributes depend on both the target's gallery and the
			// current mode, so they are fetched again through the gallery type whenever either
			// differs from the recorded pair.
			if ((this.lastGallery != target.gallery) || (this.lastMode != mode)) {
				this.lastMode = mode;
				this.lastGallery = target.gallery;
				this.ResetGalleryAttributes();
				this.galleryAttributes = ((PointAttributes)(target.galleryType.GetAttr(target.galleryIndex, DravoTec.WinForms.Internal.GalleryAttribute.Highlight, this, null)));
			}
			if (this.galleryAttributes != null) {
				this.galleryAttributes.Apply(target);
			}
			// Point attributes are applied after the gallery ones.
			if (this.pointAttributes != null) {
				this.pointAttributes.Apply(target);
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.Ignore(DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			// Sets Ignoring and records the source. OnMouseEnter and OnMouseHover clear Ignoring
			// again.
			flags |= HighlightFlags.Ignoring;
			ignoredSource = source;
			if (source != null) {
				source.ResetMouse();
			}
		}
		
		// Methods
		DravoTec.WinForms.Internal.IUIObject DravoTec.WinForms.Internal.Highlight.IHighlightManager.GetUIObject(DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args) {
			return null;
		}
		
		// Methods
		int DravoTec.WinForms.Internal.Highlight.IHighlightManager.Lock(int delta) {
			// The first lock stops mouse tracking. For example, Lock(1) gives a count of 1 with
			// capture off, and a later Lock(-1) returns the count to 0 and restores capture only
			// if Enabled is set.
			if ((lockCount == 0) && (delta > 0)) {
				flags &= ~HighlightFlags.MouseCaptured;
			}
			lockCount += delta;
			if ((lockCount == 0) && (delta < 0)) {
				if ((flags & HighlightFlags.Enabled2) == 0) {
					flags &= ~HighlightFlags.MouseCaptured;
				}
				else {
					flags |= HighlightFlags.MouseCaptured;
				}
			}
			return lockCount;
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.GenerateEvent(DravoTec.WinForms.Internal.Highlight.HighlightEvent highlightEvent, DravoTec.WinForms.Internal.IUIObject uiObject) {
			// Only Url events are forwarded, to the chart; other event kinds are ignored.
			switch (highlightEvent) {
				case DravoTec.WinForms.Internal.Highlight.HighlightEvent.Url:
					chart.OnProcessUrl(uiObject);
					break;
			}
		}
		
		event DravoTec.WinForms.Internal.Highlight.HighlightEventHandler DravoTec.WinForms.Internal.Highlight.IHighlightManager.Highlighted {
			add {
				this.highlighted = ((DravoTec.WinForms.Internal.Highlight.HighlightEventHandler)System.Delegate.Combine(this.highlighted, value));
			}
			remove {
				this.highlighted = ((DravoTec.WinForms.Internal.Highlight.HighlightEventHandler)System.Delegate.Remove(this.highlighted, value));
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.ShowHighlightedObject(DravoTec.WinForms.Internal.IHitTestElement element, System.Windows.Forms.MouseButtons button) {
			// Elements that cannot report a highlight are ignored.
			DravoTec.WinForms.Internal.Highlight.IHighlightObject highlightObject = element as DravoTec.WinForms.Internal.Highlight.IHighlightObject;
			if (highlightObject != null) {
				DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args = new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs();
				// The current resolver and the button are preloaded so the element's IsHighlight
				// can compare with or replace them; a null resolver afterwards means no highlight.
				args.Resolver = resolver;
				args.MouseButton = button;
				if (highlightObject.IsHighlight(chart, element.ContextData, args) && (args.Resolver != null)) {
					this.SetHighlight(null, args, true);
				}
			}
		}
		
		// Methods
		void DravoTec.WinForms.Internal.Highlight.IHighlightManager.ClearHighlight(object sender) {
			this.ClearHighlightCore(sender, false);
		}
		
		// Events
		internal event DravoTec.WinForms.Internal.Highlight.HighlightEventHandler Highlighted {
			// These accessors write the same delegate field as the explicit interface event, so
			// subscribers from either side receive every raise.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add {
				this.highlighted = ((DravoTec.WinForms.Internal.Highlight.HighlightEventHandler)System.Delegate.Combine(this.highlighted, value));
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove {
				this.highlighted = ((DravoTec.WinForms.Internal.Highlight.HighlightEventHandler)System.Delegate.Remove(this.highlighted, value));
			}
		}
		
		// Events
		internal event HighlightingEventHandler Highlighting {
			[MethodImpl(MethodImplOptions.Synchronized)]
			add {
				this.highlighting = ((HighlightingEventHandler)System.Delegate.Combine(this.highlighting, value));
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove {
				this.highlighting = ((HighlightingEventHandler)System.Delegate.Remove(this.highlighting, value));
			}
		}
		
		// Properties
		internal bool IsHighlighting
		{
			get {
				return ((mode & DravoTec.WinForms.Internal.Highlight.HighlightModes.On) != 0);
			}
		}
		
		// Methods
		private DravoTec.WinForms.Internal.Highlight.IHighlightResolver RaiseHighlight(object sender, DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args, DravoTec.WinForms.Internal.Highlight.IHighlightResolver newResolver) {
			// Highlighting subscribers see the proposed resolver and may substitute another one.
			// Without a resolver, they get a synthetic single left-click args with a null
			// resolver.
			if (this.highlighting != null) {
				HighlightingEventArgs highlightingArgs;
				if (newResolver != null) {
					highlightingArgs = newResolver.GetHighlightingEventArgs();
					highlightingArgs.Resolver = newResolver;
				}
				else {
					System.Windows.Forms.MouseEventArgs mouseArgs = new System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0);
					highlightingArgs = new HighlightingEventArgs(mouseArgs, null);
				}
				this.highlighting(sender, highlightingArgs);
				// A replacement resolver set by a handler becomes the return value, and callers
				// store it as the current resolver.
				if (highlightingArgs.Resolver != newResolver) {
					newResolver = highlightingArgs.Resolver;
				}
			}
			if (this.highlighted != null) {
				this.highlighted(sender, args);
			}
			return newResolver;
		}
		
		// Methods
		private void SetHighlight(object sender, DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args, bool force) {
			// With listeners and an active highlight, the old highlight is first announced as a
			// Transition carrying the old resolver before the new one is set.
			if ((this.highlighted != null) && IsHighlighting) {
				// A forced request for the resolver already shown does nothing. Non-forced calls
				// from mouse and key handling re-raise even for the same resolver.
				if (force && resolver.Equals(args.Resolver)) {
					return;
				}
				// Drops On and the previous args modes, keeping only the flag bits, while the
				// transition is raised.
				mode = (DravoTec.WinForms.Internal.Highlight.HighlightModes)((int)flags & 7);
				DravoTec.WinForms.Internal.Highlight.HighlightEventArgs transitionArgs = new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs(DravoTec.WinForms.Internal.Highlight.HighlightModes.Transition);
				transitionArgs.Resolver = resolver;
				resolver = args.Resolver;
				resolver = this.RaiseHighlight(sender, transitionArgs, resolver);
			}
			bool wasTransitioning = ((flags & HighlightFlags.Transitioning) != 0);
			// Whether the new resolver can highlight a whole series, probed with an empty point
			// info. args.Resolver must be non-null here.
			bool seriesHighlightable = (args.Resolver.CanHighlight(DravoTec.WinForms.Internal.Highlight.HighlightType.Series, new DravoTec.WinForms.Internal.Highlight.SeriesPointInfo()) != DravoTec.WinForms.Internal.Highlight.Highlightable.No);
			// A switch between series-level and non-series highlighting invalidates the fetched
			// gallery attributes.
			if (seriesHighlightable != wasTransitioning) {
				this.ResetGalleryAttributes();
			}
			if (seriesHighlightable) {
				flags |= HighlightFlags.Transitioning;
			}
			else {
				flags &= ~HighlightFlags.Transitioning;
			}
			// The final mode combines the requested mode, On, and the Dimmed2/Url2 flag bits.
			mode = args.Mode | DravoTec.WinForms.Internal.Highlight.HighlightModes.On;
			resolver = args.Resolver;
			mode = mode | ((DravoTec.WinForms.Internal.Highlight.HighlightModes)((int)flags & 7));
			// The combined mode is written back so Highlighted listeners see what is actually in
			// effect.
			args.Mode = mode;
			resolver = this.RaiseHighlight(sender, args, resolver);
		}
		
		// Methods
		internal void HandleKey(bool keyDown, System.Windows.Forms.KeyEventArgs keyArgs, DravoTec.WinForms.Internal.Highlight.IHighlightSource source) {
			// When the current resolver handles the key, the same resolver is re-raised as an
			// Immediate highlight so listeners redraw.
			if ((resolver != null) && resolver.OnKey(keyDown, keyArgs)) {
				DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args = new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs(DravoTec.WinForms.Internal.Highlight.HighlightModes.Immediate);
				args.Resolver = resolver;
				this.SetHighlight(source, args, false);
			}
		}
		
		// Methods
		internal void RefreshHighlightModes() {
			// Only the low three bits are replaced, which keeps On and any other mode bits of the
			// current highlight.
			mode &= ~((DravoTec.WinForms.Internal.Highlight.HighlightModes)7);
			mode = mode | ((DravoTec.WinForms.Internal.Highlight.HighlightModes)((int)flags & 7));
			// Listeners are notified as a GlobalChange with the unchanged resolver.
			this.RaiseHighlight(null, new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs(mode | DravoTec.WinForms.Internal.Highlight.HighlightModes.GlobalChange), resolver);
		}
		
		// Properties
		internal bool Url
		{
			get {
				return ((flags & HighlightFlags.Url2) != 0);
			}
			set {
				if (value) {
					flags |= HighlightFlags.Url2;
				}
				else {
					flags &= ~HighlightFlags.Url2;
				}
				// The Url bit is part of the mode, so listeners are told at once.
				this.RefreshHighlightModes();
			}
		}
		
		// Methods
		private void ClearHighlightCore(object sender, bool force) {
			// A forced clear releases every outstanding lock in one call, which also restores
			// mouse tracking from Enabled.
			if (force && (lockCount != 0)) {
				((DravoTec.WinForms.Internal.Highlight.IHighlightManager)this).Lock(-lockCount);
			}
			// Unforced clears from mouse events stop here while tracking is suspended, which is
			// how a locked highlight survives mouse movement.
			if (!IsHighlighting || ((flags & HighlightFlags.MouseCaptured) == 0)) {
				return;
			}
			// Removes On, so IsHighlighting becomes false.
			mode = (DravoTec.WinForms.Internal.Highlight.HighlightModes)((int)flags & 7);
			if (this.highlighted != null) {
				// Listeners receive a None event with no resolver. Any resolver a Highlighting
				// handler supplies is discarded, because the resolver is cleared below.
				this.RaiseHighlight(sender, new DravoTec.WinForms.Internal.Highlight.HighlightEventArgs(DravoTec.WinForms.Internal.Highlight.HighlightModes.None), null);
			}
			resolver = null;
		}
		
		// Methods
		public override System.String ToString() {
			return "Highlight Attributes";
		}
		
		// Properties
		[NotifyParentProperty(true), SfxDescriptionAttribute("HighlightAttributes.Enabled"), DefaultValue(true)]
		public bool Enabled
		{
			get {
				return ((flags & HighlightFlags.Enabled2) != 0);
			}
			set {
				if (value) {
					flags |= HighlightFlags.Enabled2;
					// Enabled changes mouse tracking immediately only when unlocked; otherwise the
					// final unlock applies it.
					if (lockCount == 0) {
						flags |= HighlightFlags.MouseCaptured;
					}
				}
				else {
					flags &= ~HighlightFlags.Enabled2;
					if (lockCount == 0) {
						flags &= ~HighlightFlags.MouseCaptured;
					}
				}
			}
		}
		
		// Properties
		[NotifyParentProperty(true), DefaultValue(true), SfxDescriptionAttribute("HighlightAttributes.Dimmed")]
		public bool Dimmed
		{
			get {
				return ((flags & HighlightFlags.Dimmed2) != 0);
			}
			set {
				if (value) {
					flags |= HighlightFlags.Dimmed2;
				}
				else {
					flags &= ~HighlightFlags.Dimmed2;
				}
			}
		}
		
		// Properties
		[NotifyParentProperty(true), DefaultValue(false), SfxDescriptionAttribute("HighlightAttributes.IgnorePointAttributes")]
		public bool IgnorePointAttributes
		{
			get {
				return ((flags & HighlightFlags.SkipPointAttributes) != 0);
			}
			set {
				if (value) {
					flags |= HighlightFlags.SkipPointAttributes;
				}
				else {
					flags &= ~HighlightFlags.SkipPointAttributes;
				}
			}
		}
		
		// Properties
		[SfxDescriptionAttribute("HighlightAttributes.Speed"), NotifyParentProperty(true), DefaultValue(HighlightSpeed.Normal)]
		public HighlightSpeed Speed
		{
			get {
				return speed;
			}
			set {
				speed = value;
			}
		}
		
		// Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public DravoTec.WinForms.PointAttributes PointAttributes
		{
			get {
				// Created on first access, so Dispose and Serialize may see null.
				if (this.pointAttributes == null) {
					this.pointAttributes = new PointAttributes();
				}
				return this.pointAttributes;
			}
		}
		
		// Methods
		public void HighlightItem(object item) {
			// Clears any highlight and releases all locks first, then shows the item and takes one
			// lock so mouse movement does not clear it until ClearHighlight is called.
			ClearHighlight(null);
			DravoTec.WinForms.Internal.IHitTestElement hite = item as DravoTec.WinForms.Internal.IHitTestElement;
			// Items that are not hit-test elements leave the chart with no highlight.
			if (hite == null) {
				return;
			}
			// Point attributes are replaced by a point hit element for their series and point, so
			// the highlight covers that data point.
			PointAttributes pointAttr = item as PointAttributes;
			if (pointAttr != null) {
				hite = new PointHitElement(chart, pointAttr.Series, pointAttr.Point, true, false);
			}
			((DravoTec.WinForms.Internal.Highlight.IHighlightManager)this).ShowHighlightedObject(hite, System.Windows.Forms.MouseButtons.Left);
			((DravoTec.WinForms.Internal.Highlight.IHighlightManager)this).Lock(1);
		}
		
		// Methods
		public void ClearHighlight(object sender) {
			// Forced, so it also releases locks taken by HighlightItem.
			this.ClearHighlightCore(sender, true);
		}
	}
}
