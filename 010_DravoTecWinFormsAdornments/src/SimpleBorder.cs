/*
 * Maps a SimpleBorderType setting to BorderCoreType edge styles and has SimpleBorderCore measure
 * and paint them as the Outside, Inside or External border of a host. A host assigns itself
 * through IAdornment.Host. After that, the Color getter falls back to the host's ambient border
 * colour, and every property setter notifies the host that the adornment is dirty. RecalcLayout
 * shrinks a rectangle by the same edge thickness that IAdornment.Draw paints, and the drawing pass
 * may end with a background fill. The public Draw wraps a plain Graphics for a single Outside
 * pass.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;

using DravoTec.WinForms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Adornments
{
	[TypeConverter(typeof(SimpleBorderConverter))]
	public sealed class SimpleBorder: MarshalByRefObject, IAdornment, IPersistable, IBorderAdornment
	{
		private SimpleBorderType borderType;
		/// <summary>
		/// Empty means no explicit colour: the Color getter then returns the host's ambient border
		/// colour, and with no host Draw uses the caller's external colour.
		/// </summary>
		private Color borderColor;
		/// <summary>
		/// When set, the External item draws only the opposite style instead of the opposite plus
		/// the normal edge, and RecalcLayout insets only once.
		/// </summary>
		private bool internalOpposite;
		/// <summary>
		/// Null until a host assigns itself; the Color getter and every setter check it before use.
		/// </summary>
		private IAdornmentHost host;

		public SimpleBorder ()
			: this (SimpleBorderType.Color)
		{
		}

		public SimpleBorder (SimpleBorderType type, Color clr)
		{
			borderType = type;
			borderColor = clr;
		}

		public SimpleBorder (SimpleBorderType type) 
			: this (type, Color.Empty)
		{
		}

		/// <summary>
		/// The loading flag is not read. The type is taken from the return value and the other two
		/// fields are passed by ref, so each field ends up with whatever the persist object yields,
		/// with Color and false as the defaults.
		/// </summary>
		void IPersistable.Serialize (bool loading, IPersistBase persist)
		{
			borderType = (SimpleBorderType) persist.Serialize ("Type", borderType, SimpleBorderType.Color);
			persist.Serialize ("Color", ref borderColor);
			persist.Serialize ("InternalOpposite", ref internalOpposite, false);
		}

		AdornmentFlags IAdornment.Flags 
		{
			get
			{
				AdornmentFlags flags = AdornmentFlags.Border;
				// Every type whose underlying value is at most that of Light is also reported
				// flat, so this test depends on the declaration order of SimpleBorderType.
				if (borderType <= SimpleBorderType.Light)
				{
					flags |= AdornmentFlags.Flat;
				}
				return flags;
			}
		}

		IAdornmentHost IAdornment.Host 
		{
			get
			{
				return host;
			}
			set
			{
				host = value;
			}
		}

		public void Draw (Graphics g, Rectangle r, Color clrExternal)
		{
			GraphicsEx gx = new GraphicsEx (g);

			AdornmentInfo ai = new AdornmentInfo ();
			ai.clrExternal = clrExternal;
			// bNoBack keeps the closing background step from running unless its fill condition
			// holds.
			ai.bNoBack = true;

			PaintInfo pi = new PaintInfo ();
			pi.adornment = this;
			pi.gx = gx;
			((IAdornment) this).Draw (AdornmentItem.Outside, gx, ref r, ref ai, ref pi);
			gx.Graphics = null;
		}

		AdornmentFlags IAdornment.Draw (AdornmentItem item, IGraphicsEx gx, ref Rectangle rc, ref AdornmentInfo info, ref PaintInfo paintInfo)
		{
			if (borderType != SimpleBorderType.None)
			{
				// nParam carries the dock area as an int; GetFlags only uses it for the Inside
				// item.
				DockArea da = (DockArea) info.nParam;
				BorderCoreFlag fFlags = GetFlags (item, da);
				BorderCoreType bt = BorderType;
				Color clr = Color;
				if (clr.IsEmpty)
				{
					clr = info.clrExternal;
				}

				switch (item)
				{
				case AdornmentItem.Outside:
					SimpleBorderCore.DrawEdge (gx, ref rc, bt, fFlags, clr, false);
					break;

				case AdornmentItem.Inside:
				{
					// Measuring an empty rectangle leaves only the change that CalcEdge applies,
					// so negating the result gives the band thickness; for example, a result width
					// of -2 gives a 2-pixel band.
					Rectangle rcEdge = new Rectangle (0, 0, 0, 0);
					Rectangle rcOut = rc;
					bool bAdjust = true;

					// The Etched and Bump combinations and any flat type keep only the Left or Top
					// edge of the pair. Etched and Bump also skip stretching by the outside
					// adornment's offsets, and every other type gets Swap.
					if ((bt == (BorderCoreType.RaisedInner | BorderCoreType.SunkenOuter)) || (bt == (BorderCoreType.SunkenInner | BorderCoreType.RaisedOuter)))
					{
						bAdjust = false;
						fFlags &= ~(BorderCoreFlag.Right | BorderCoreFlag.Bottom);
					}
					else if ((bt & BorderCoreType.Flat) != 0)
					{
						fFlags &= ~(BorderCoreFlag.Right | BorderCoreFlag.Bottom);
					}
					else
					{
						fFlags |= BorderCoreFlag.Swap;
					}

					SimpleBorderCore.CalcEdge (ref rcEdge, bt, fFlags, true);
					int width = -rcEdge.Width;
					int height = -rcEdge.Height;

					// For a side dock area (Left or Right), the edge band takes the computed width;
					// otherwise it takes the height. On Left the band is pushed to the right side
					// of rc, on Top to the bottom side.
					if (ChartUtil.IsVerticalDock (da))
					{
						if (da == DockArea.Left)
						{
							rcOut.X = rcOut.Right - width;
						}

						rcOut.Width = width;
					}
					else
					{
						if (da == DockArea.Top)
						{
							rcOut.Y = rcOut.Bottom - height;
						}

						rcOut.Height = height;
					}

					// Stretches the band along its length by the outside adornment's offsets so it
					// meets that border. For example, start 2 and end 1 on a Left dock move Y up
					// by 2 and grow Height by 3.
					if ((info.adornmentOutside != null) && bAdjust)
					{
						int internalLeft;
						int internalRight;

						info.adornmentOutside.GetInternalOffset (this, da, out internalLeft, out internalRight);
						if (ChartUtil.IsVerticalDock (da))
						{
							rcOut.Y -= internalLeft;
							rcOut.Height += internalLeft + internalRight;
						}
						else
						{
							rcOut.X -= internalLeft;
							rcOut.Width += internalLeft + internalRight;
						}
					}

					SimpleBorderCore.DrawEdge (gx, ref rcOut, bt, fFlags, clr, false);

					// Removes the band from rc. Right and Bottom move the origin past it, while
					// Left and Top keep the origin because the band sits at their far side.
					if (ChartUtil.IsVerticalDock (da))
					{
						if (da == DockArea.Right)
						{
							rc.X += width;
						}

						rc.Width -= width;
					}
					else
					{
						if (da == DockArea.Bottom)
						{
							rc.Y += height;
						}

						rc.Height -= height;
					}
					break;
				}

				case AdornmentItem.External:
				{
					// rc is passed by ref to both DrawEdge calls, so the normal edge is drawn in
					// whatever rectangle the opposite-style call leaves.
					BorderCoreType oppositeType = OppositeBorderType;
					if (internalOpposite)
					{
						bt = oppositeType;
					}
					else if ((bt & BorderCoreType.Flat) == 0)
					{
						SimpleBorderCore.DrawEdge (gx, ref rc, oppositeType, fFlags, clr, false);
					}

					SimpleBorderCore.DrawEdge (gx, ref rc, bt, fFlags, clr, false);
					break;
				}
				}
			}

			// The fill also runs when the border type is None. It runs whenever bNoBack is false,
			// or for an External dock border whose background differs from the external colour, is
			// not transparent and has the Origin paint bar set.
			bool bFill = (info.dockBorder == DockBorder.External) && (info.clrBack != info.clrExternal) && (info.clrBack != Color.Transparent);
			if (!info.bNoBack || (bFill && ((paintInfo.paintBar & PaintBar.Origin) != 0)))
			{
				ChartUtil.DrawBackground (paintInfo.gx, ref rc, paintInfo.adornmentBack, info.clrBack);
			}

			return AdornmentFlags.Drawn;
		}

		void IAdornment.RecalcLayout (AdornmentItem item, ref Rectangle rc, ref Rectangle rcOther, int param)
		{
			// The None type leaves rc unchanged, matching Draw, which paints no edge for it.
			if (borderType == SimpleBorderType.None)
			{
				return;
			}

			DockArea da = (DockArea) param;
			BorderCoreFlag fFlags = GetFlags (item, da);
			BorderCoreType bct = BorderType;
			Rectangle rcOrg = rc;

			if (item == AdornmentItem.Inside)
			{
				// This is the same edge reduction that Draw applies to Etched, Bump and flat
				// types, so the measured band matches the painted one.
				if ((bct == (BorderCoreType.RaisedInner | BorderCoreType.SunkenOuter)) || (bct == (BorderCoreType.SunkenInner | BorderCoreType.RaisedOuter)) || ((bct & BorderCoreType.Flat) != 0))
				{
					fFlags &= ~(BorderCoreFlag.Right | BorderCoreFlag.Bottom);
				}
			}

			SimpleBorderCore.CalcEdge (ref rc, bct, fFlags, true);

			// For Left and Top the original origin is restored, so the band is taken from the far
			// side where Draw places it.
			if (item == AdornmentItem.Inside)
			{
				if (da == DockArea.Left)
				{
					rc.X = rcOrg.X;
				}
				else if (da == DockArea.Top)
				{
					rc.Y = rcOrg.Y;
				}
			}
			else if ((item == AdornmentItem.External) && !internalOpposite && ((bct & BorderCoreType.Flat) == 0))
			{
				SimpleBorderCore.CalcEdge (ref rc, bct, fFlags, true);
			}
		}

		/// <summary>
		/// The offset is one pixel for each outer or inner layer the border has, so a raised border
		/// gives 2 and a flat colour border gives 1. On the far sides (Right and Bottom) the end offset is one less.
		/// </summary>
		void IAdornment.GetInternalOffset (IAdornment adornment, DockArea dockArea, out int offsetStart, out int offsetEnd)
		{
			BorderCoreType outerType = BorderType;
			int offset = 0;
			if ((outerType & BorderCoreType.Outer) != 0)
			{
				offset++;
			}

			if ((outerType & BorderCoreType.Inner) != 0)
			{
				offset++;
			}

			offsetStart = offset;
			offsetEnd = offset;
			if (ChartUtil.IsFarDock (dockArea))
			{
				offsetEnd--;
			}
		}

		void IDisposable.Dispose ()
		{
		}

		public override string ToString ()
		{
			return "Simple Border";
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string AssemblyName
		{
			get
			{
				// Reports the simple name of the assembly holding this type; the setter discards
				// its value.
				return GetType ().Assembly.GetName ().Name;
			}
			set
			{
			}
		}

		[SfxDescription("SimpleBorder.Color")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[NotifyParentProperty(true)]
		public Color Color
		{
			get
			{
				if (borderColor.IsEmpty && (host != null))
				{
					return host.FrameAmbient.GetElementColor(ElementColor.Border);
				}
				return borderColor;
			}
			set
			{
				// Colour and InternalOpposite changes pass false, false to OnAdornmentDirty,
				// whereas a Type change passes true, true.
				borderColor = value;
				if (host != null)
				{
					host.OnAdornmentDirty (false, false);
				}
			}
		}

		[DefaultValue(false)]
		[SfxDescription("SimpleBorder.InternalOpposite")]
		public bool InternalOpposite
		{
			get
			{
				return internalOpposite;
			}
			set
			{
				internalOpposite = value;
				if (host != null)
				{
					host.OnAdornmentDirty (false, false);
				}
			}
		}

		[SfxDescription("SimpleBorder.Type")]
		[DefaultValue(SimpleBorderType.Color)]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SimpleBorderType Type
		{
			get
			{
				return borderType;
			}
			set
			{
				borderType = value;
				if (host != null)
				{
					host.OnAdornmentDirty (true, true);
				}
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeColor()
		{
			// Checks the field rather than the Color property, so a colour inherited from the host
			// is not serialized.
			return !borderColor.IsEmpty;
		}

		/// <summary>
		/// Inside docks get only the two edges that run along the band, plus Adjust. Outside,
		/// External and any other dock area get all four sides.
		/// </summary>
		private BorderCoreFlag GetFlags (AdornmentItem item, DockArea dockArea)
		{
			if (item == AdornmentItem.Inside)
			{
				switch (dockArea)
				{
				case DockArea.Left:
				case DockArea.Right:
					return BorderCoreFlag.Left | BorderCoreFlag.Right | BorderCoreFlag.Adjust;

				case DockArea.Top:
				case DockArea.Bottom:
					return BorderCoreFlag.Top | BorderCoreFlag.Bottom | BorderCoreFlag.Adjust;
				}
			}
			return BorderCoreFlag.Top | BorderCoreFlag.Left | BorderCoreFlag.Right | BorderCoreFlag.Bottom | BorderCoreFlag.Adjust;
		}

		/// <summary>
		/// Translates the public type into core edge layers; None and any unlisted value give 0,
		/// which also yields a zero internal offset.
		/// </summary>
		private BorderCoreType BorderType
		{
			get
			{
				switch (borderType)
				{
				case SimpleBorderType.Raised:
					return BorderCoreType.RaisedInner | BorderCoreType.RaisedOuter;

				case SimpleBorderType.RaisedOuter:
					return BorderCoreType.RaisedOuter;

				case SimpleBorderType.Dark:
					return BorderCoreType.DarkOuter;

				case SimpleBorderType.Etched:
					return BorderCoreType.RaisedInner | BorderCoreType.SunkenOuter;

				case SimpleBorderType.Color:
					return BorderCoreType.Outer | BorderCoreType.Flat;

				case SimpleBorderType.RaisedInner:
					return BorderCoreType.RaisedInner;

				case SimpleBorderType.Bump:
					return BorderCoreType.SunkenInner | BorderCoreType.RaisedOuter;

				case SimpleBorderType.SunkenOuter:
					return BorderCoreType.SunkenOuter;

				case SimpleBorderType.Sunken:
					return BorderCoreType.SunkenInner | BorderCoreType.SunkenOuter;

				case SimpleBorderType.SunkenInner:
					return BorderCoreType.SunkenInner;

				case SimpleBorderType.Light:
					return BorderCoreType.LightOuter;
				}
				return 0;
			}
		}

		/// <summary>
		/// Swaps raised and sunken layers. Dark, Etched, Color, Bump and Light give the same value
		/// as BorderType, so for those types the External item draws the same style twice unless it
		/// is flat.
		/// </summary>
		private BorderCoreType OppositeBorderType
		{
			get
			{
				switch (borderType)
				{
				case SimpleBorderType.Raised:
					return BorderCoreType.SunkenInner | BorderCoreType.SunkenOuter;

				case SimpleBorderType.RaisedOuter:
					return BorderCoreType.SunkenOuter;

				case SimpleBorderType.Dark:
					return BorderCoreType.DarkOuter;

				case SimpleBorderType.Etched:
					return BorderCoreType.RaisedInner | BorderCoreType.SunkenOuter;

				case SimpleBorderType.Color:
					return BorderCoreType.Outer | BorderCoreType.Flat;

				case SimpleBorderType.RaisedInner:
					return BorderCoreType.SunkenInner;

				case SimpleBorderType.Bump:
					return BorderCoreType.SunkenInner | BorderCoreType.RaisedOuter;

				case SimpleBorderType.SunkenOuter:
					return BorderCoreType.RaisedOuter;

				case SimpleBorderType.Sunken:
					return BorderCoreType.RaisedInner | BorderCoreType.RaisedOuter;

				case SimpleBorderType.SunkenInner:
					return BorderCoreType.RaisedInner;

				case SimpleBorderType.Light:
					return BorderCoreType.LightOuter;
				}
				return 0;
			}
		}
	}
}
