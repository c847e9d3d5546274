/*
 * Paints an image as an adornment background in one of five modes: stretched, clipped, centered,
 * dimmed as a watermark, or tiled. Changing the image, mode or back color through the properties
 * tells the host to repaint, and IPersistable stores and loads the same three values. RecalcLayout
 * records the item rectangle, which Draw then uses as the image's target bounds. The public Draw
 * overload builds default paint state around a plain Graphics and runs the same adornment path.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;

using DravoTec.WinForms.Internal;
using DravoTec.WinForms;

namespace DravoTec.WinForms.Adornments
{
	[TypeConverter(typeof(InstanceDescriptorConverter))]
	public class ImageBackground : MarshalByRefObject,IAdornment,IPersistable,IBackgroundAdornment
	{
		#region Fields
		private ImageMode mode;
		private Image image;
		private Rectangle rect;
		private IAdornmentHost host;
		private Color clrBack;
		/// <summary>
		/// Cached from the image so Stretch and Tile modes can tell whether an alpha channel needs
		/// a back fill underneath.
		/// </summary>
		private PixelFormat pixelFormat;
		#endregion
		#region Constructors
		public ImageBackground()
		{
		}

		public ImageBackground( string path )
		{
			Image = Image.FromFile( path );
		}

		public ImageBackground( Image image )
		{
			Image = image;
		}
		#endregion
		#region ToString
		public override string ToString()
		{
			return "Image";
		}
		#endregion
		#region IPersistBase
		void IPersistable.Serialize( bool bStoring, IPersistBase pb )
		{
			// Mode defaults to Stretch. On load the image field is filled by ref, bypassing the
			// Image setter, so pixelFormat has to be recomputed here.
			mode = (ImageMode) pb.Serialize( "Mode", mode, ImageMode.Stretch ); 
			pb.Serialize( "Image", ref image );
			pb.Serialize( "BackColor", ref clrBack );
			if ( !bStoring )
				pixelFormat = ( image == null ) ? PixelFormat.Undefined : image.PixelFormat;
		}
		#endregion
		#region IDisposable
		void IDisposable.Dispose()
		{
			if ( image != null )
				image.Dispose();
		}
		#endregion
		#region Private Implementation
		/// <summary>
		/// Builds the source rectangle in the image from pt to the image's far edges, then trims it
		/// so that drawing at (x,y) stays inside rc. Example: a 100x80 image, pt (30,10) and rc
		/// starting at x=0 with width 50 give (30,10,70,70), whose width is then trimmed to 50. If
		/// pt is past the image, the result is Empty.
		/// </summary>
		private Rectangle UpdateRect( Size sz, Point pt, Rectangle rc, int x, int y )
		{
			Rectangle r = new Rectangle( pt.X, pt.Y, sz.Width - pt.X, sz.Height - pt.Y );
			if ( r.Width <= 0 || r.Height <= 0 )
				return Rectangle.Empty;
			if ( x + r.Width > rc.Right )
				r.Width = rc.Right - x;
			if ( y + r.Height > rc.Bottom )
				r.Height = rc.Bottom - y;
			return r;
		}
		private void FillBack( IGraphicsEx gx, Rectangle r, Color clr )
		{
			// A back color set on this object overrides the color passed in by the caller.
			Color clrFill = !clrBack.IsEmpty ? clrBack : clr;
			Brush brush = new SolidBrush( clrFill );
			gx.FillRectangle( brush, r );
			brush.Dispose();
		}
		#endregion
		#region Properties
		[SfxDescription("ImageBackground.Mode")]
		[DefaultValue(ImageMode.Stretch)]
		[NotifyParentProperty(true)]
		public ImageMode Mode {
			get { return mode; }
			set
			{
				mode = value;
				if ( host != null )
					host.OnAdornmentDirty( false, false );
			}
		}
		[SfxDescription("ImageBackground.Image")]
		[DefaultValue(null)]
		[NotifyParentProperty(true)]
		public Image Image {
			get { return image; }
			set
			{
				image = value;
				this.pixelFormat = ( ( this.image == null ) ? PixelFormat.Undefined : this.image.PixelFormat );
				if ( host != null )
					host.OnAdornmentDirty( false, false );
			}
		}
		[SfxDescription("ImageBackground.BackColor")]
		[NotifyParentProperty(true)]
		public Color BackColor
		{
			get { return clrBack; }
			set
			{
				clrBack = value;
				if ( host != null )
					host.OnAdornmentDirty( false, false );
			}
		}
		#endregion
		#region IAdornment
		AdornmentFlags IAdornment.Draw( AdornmentItem item, IGraphicsEx gx, ref Rectangle r, ref AdornmentInfo ai, ref PaintInfo pi )
		{
			// Uses the caller's back color, or else the host's ambient back color when that is
			// empty.
			Color clr = ai.clrBack;
			if ( clr.IsEmpty && ai.host != null )
				clr = ( (IAmbientDisplay) ai.host.FrameAmbient ).GetElementColor( ElementColor.BackColor );

			if ( image == null ) {
				FillBack( gx, r, clr );
				return AdornmentFlags.Painted;
			}

			// Target bounds are the laid-out item rectangle, or the paint rectangle if there is
			// none. Shifting by the negative offset keeps the image anchored to the host while
			// only part of it is repainted.
			Rectangle rb = !rect.IsEmpty ? rect : r;
			if ( ( pi.paintBar & PaintBar.NoOffset ) != 0 ) {
				if ( ( pi.paintBar & PaintBar.Inversion ) == 0 )
					rb = r;
			} else
				rb.Offset( -ai.ptOffset.X, -ai.ptOffset.Y );

			Size size = image.Size;
			Rectangle rcImage = new Rectangle();

			#region stretch
			// In watermark mode a metafile is stretched like Stretch mode, without the dimming.
			if ( mode == ImageMode.Stretch || ( mode == ImageMode.Watermark && image is Metafile ) ) { 
				if ( ( pixelFormat & ( PixelFormat.Alpha | PixelFormat.PAlpha ) ) != 0 )
					FillBack( gx, r, clr );
				// Clipping to r keeps the image, drawn over the possibly larger rb, inside the
				// area being painted. The clip is cleared afterwards.
				Region rgn = new Region( r );
				gx.Clip = rgn;
				gx.DrawImage( image, rb );
				rgn.Dispose();
				gx.Clip = null;
				return AdornmentFlags.Painted;
			} 
			#endregion

			#region clipped
			if ( mode == ImageMode.Clipped ) {
				FillBack( gx, r, clr );
				rcImage = UpdateRect( size, ai.ptOffset, r, r.X, r.Y );
				// With Inversion and an offset, the source starts at r's location instead of at
				// the host offset.
				if ( ( pi.paintBar & PaintBar.Inversion ) != 0 && ( pi.paintBar & PaintBar.NoOffset ) == 0 )
					rcImage.Location = r.Location;
				gx.DrawImage( image, r.X, r.Y, rcImage );
				return AdornmentFlags.Painted;
			}
			#endregion

			#region center
			if ( mode == ImageMode.Center || mode == ImageMode.Watermark ) { 
				FillBack( gx, r, clr );
				// Example: rb.X 10, rb width 200, image width 120 gives x=50. If r.X is 60, the
				// left trim below sets the source X to 10, reduces the width by 10 and moves x to
				// 60.
				int x = rb.X + ( rb.Width - size.Width ) / 2;
				int y = rb.Y + ( rb.Height - size.Height ) / 2;
				rcImage = new Rectangle( 0, 0, size.Width, size.Height );
				if ( x + rcImage.Width > r.Right )
					rcImage.Width = r.Right - x;
				if ( y + rcImage.Height > r.Bottom )
					rcImage.Height = r.Bottom - y;
				if ( x < r.X ) {
					rcImage.Width -= r.X - x;
					rcImage.X = r.X - x;
					x = r.X;
				}
				if ( y < r.Y ) {
					rcImage.Height -= r.Y - y;
					rcImage.Y = r.Y - y;
					y = r.Y;
				}

				if ( mode == ImageMode.Center ) {
					gx.DrawImage( image, x, y, rcImage );
					return AdornmentFlags.Painted;
				}

				#region watermark
				FillBack( gx, r, clr );
				ImageAttributes ia = new ImageAttributes();
				ColorMatrix cm = new ColorMatrix();
				// Matrix33 scales alpha, so the image is drawn at 40% opacity over the back fill.
				cm.Matrix33 = 0.4f;
				ia.SetColorMatrix(cm,ColorMatrixFlag.Default,ColorAdjustType.Bitmap);
				gx.DrawImage( image, new Rectangle( x, y, rcImage.Width, rcImage.Height ), rcImage.X, rcImage.Y, rcImage.Width, rcImage.Height, GraphicsUnit.Pixel, ia);
				return AdornmentFlags.Painted;
				#endregion
			} 
			#endregion

			#region tile
			if ( mode == ImageMode.Tile ) { 
				if ( ( pixelFormat & ( PixelFormat.Alpha | PixelFormat.PAlpha ) ) != 0 )
					FillBack( gx, r, clr );
				Point pt = r.Location;
				if ( ( pi.paintBar & PaintBar.NoOffset ) == 0 )
					pt.Offset( ai.ptOffset );
				// The modulo aligns tiles with the host origin across partial repaints. Example:
				// pt.X 250 with an image width of 100 starts the first column at source X 50 with
				// width 50, and later columns start at 0.
				rcImage.Y = pt.Y % size.Height;
				for ( int y = r.Top; y < r.Bottom; y += rcImage.Height ) {
					rcImage.X = pt.X % size.Width;
					rcImage.Height = size.Height - rcImage.Y;
					if ( y + rcImage.Height > r.Bottom )
						rcImage.Height = r.Bottom - y;
					for ( int x = r.Left; x < r.Right; x += rcImage.Width ) {
						rcImage.Width = size.Width - rcImage.X;
						if ( x + rcImage.Width > r.Right )
							rcImage.Width = r.Right - x;
						gx.DrawImage( image, x, y, rcImage );
						rcImage.X = 0;
					}
					rcImage.Y = 0;
				}
			} 
			#endregion
			return AdornmentFlags.Painted; 
		}

		void IAdornment.RecalcLayout( AdornmentItem item, ref Rectangle rc, ref Rectangle rcItem, int nZOrder )
		{
			// Saved as the target bounds for the Stretch, Center and Watermark modes.
			this.rect = rcItem;
		}

		void IAdornment.GetInternalOffset( IAdornment adornment, DockArea dock, out int x, out int y )
		{
			x = y = 0;
		}

		AdornmentFlags IAdornment.Flags {
			get { return AdornmentFlags.None; }
		}

		IAdornmentHost IAdornment.Host {
			get { return host; }
			set	{ host = value; }
		}

		/// <summary>
		/// Always reports Transparent, and the setter ignores its value.
		/// </summary>
		Color IAdornment.Color {
			get { return Color.Transparent; }
			set { }
		}
		#endregion

		#region Draw
		/// <summary>
		/// There is no host here, so the back color comes only from clrExternal or BackColor. The
		/// Graphics is detached from the wrapper after drawing.
		/// </summary>
		public void Draw( Graphics g, Rectangle r, Color clrExternal )
		{
			GraphicsEx gx = new GraphicsEx( g );
			AdornmentInfo ai = default( AdornmentInfo );
			ai.clrExternal = clrExternal;
			ai.clrBack = clrExternal;
			PaintInfo pi = default( PaintInfo );
			pi.adornment = this;
			pi.gx = gx;
			( (IAdornment) this ).Draw( AdornmentItem.Pane, gx, ref r, ref ai, ref pi );
			gx.Graphics = null;
		} 
		#endregion

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public string AssemblyName
		{
			// Returns the defining assembly's name. The setter does nothing, and
			// ShouldSerializeAssemblyName keeps this property out of designer serialization.
			get { return GetType().Assembly.GetName().Name; }
			set { }
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeBackColor()
		{
			// BackColor is serialized only when set. Resetting it to Empty makes drawing fall back
			// to the caller's color.
			return !clrBack.IsEmpty;
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetBackColor()
		{
			BackColor = Color.Empty;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAssemblyName()
		{
			return false;
		}

    }
}
