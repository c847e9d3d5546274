/*
 * Draws an image-based window skin: a frame built from corner, edge and bar cells taken from
 * bitmaps, plus a gradient, a background, an external mask and separators between docked panels.
 * Each instance paints through a painter cloned from a source adornment. That adornment is either
 * loaded per border type from embedded resources and kept in a static per-type descriptor table,
 * or loaded from a .resources file and owned by the instance. The host calls RecalcLayout to get
 * the outer, inner and docked-panel rectangles, and Draw to paint the Background, DockArea and
 * Foreground items. Changing the type or loading saved settings rebuilds the painter through
 * SetType, which carries the base color and frame ambient over to the new clone.
 */
namespace DravoTec.WinForms.Adornments
{
	using DravoTec.WinForms;	
	using DravoTec.WinForms.Internal;

	using System;
	using System.ComponentModel;
	using System.Drawing;
    using System.Drawing.Drawing2D;
	using System.Globalization;
	using System.IO;
	using System.Threading;

	[TypeConverter(typeof (ImageBorderConverter))]

	public sealed class ImageBorder : MarshalByRefObject, IAdornment, IPersistable, IBorderAdornment
	{
		/// <summary>
		/// Image name passed to the stock adornment when a skin is loaded from a .resources file.
		/// </summary>
		internal const string BorderImageFile = "border01.bmp";
	
		internal const string MaskImageFile = "mask01.bmp";

		internal const string MaskExtImageFile = "maskExt01.bmp";

		/// <summary>
		/// Per-instance clone made by CloneBorder from painterBase; it holds the colors, tint and
		/// frame ambient that this instance changes.
		/// </summary>
		BorderPainterBase painter;

		/// <summary>
		/// Source adornment that supplies the flags, margins, bar metrics, tile offsets and
		/// elements read throughout layout and painting.
		/// </summary>
		AdornmentBase painterBase;

		/// <summary>
		/// True when painterBase belongs to the static descriptor table; Dispose then leaves it
		/// alone, because other instances of the same type use it too.
		/// </summary>
		bool externalPainter = false;

		ImageBorderType type;

		IAdornmentHost adornmentHost;

		/// <summary>
		/// Index into the descriptor table for the current type; -1 for a skin loaded from a file,
		/// which also means IAdornment.Draw takes no mutex.
		/// </summary>
		int entry = -1;

		/// <summary>
		/// One descriptor per ImageBorderType, indexed by the enum's integer value and shared by
		/// every instance.
		/// </summary>
		static BorderDescriptor[] data;

		static bool initd;

		/// <summary>
		/// Builds the descriptor table and gives each entry the type whose resource folder it loads
		/// from. The explicit indexes require the enum to have at least 20 values numbered from 0;
		/// otherwise the array access throws while the type is being initialized.
		/// </summary>
		static ImageBorder()
		{
			initd = true;

			int entries = Enum.GetValues( typeof(ImageBorderType)).Length;

			data = new BorderDescriptor[ entries ];

			for (int i = 0; i < entries; i++)
				data[i].type = (ImageBorderType)i;

			// These entries point at another type's folder, so SetType loads their images from the
			// Arch, Solid or Rounded resources while still using the requested type's own image
			// name.
			data[3].type = ImageBorderType.Arch;
			data[4].type = ImageBorderType.Arch;
			data[5].type = ImageBorderType.Arch;

			data[7].type = ImageBorderType.Solid;
			data[8].type = ImageBorderType.Solid;
			data[9].type = ImageBorderType.Solid;

			data[10].type = ImageBorderType.Solid;
			data[11].type = ImageBorderType.Solid;
			data[12].type = ImageBorderType.Solid;
			data[13].type = ImageBorderType.Solid;

			data[17].type = ImageBorderType.Rounded;
			data[18].type = ImageBorderType.Rounded;
			data[19].type = ImageBorderType.Rounded;
		}

		public ImageBorder() : this( ImageBorderType.RoundedShadow)
		{
		}

    public override string ToString()
    {
      return "Image Skin";
    }

		/// <summary>
		/// Saves or loads the type and base color. On load, the color is read into the current
		/// painter first; SetType then copies that BaseColor onto the freshly cloned painter, so
		/// the loaded color survives the rebuild.
		/// </summary>
		void IPersistable.Serialize(bool save, IPersistBase data)
		{
			this.type = (ImageBorderType) data.Serialize("Type", type, ImageBorderType.RoundedShadow);

			data.Serialize("Color", ref painter.BaseColor);

			if (!save)
				SetType( type, true);
		}

		public ImageBorder(ImageBorderType type) : this(type, Color.Empty)
		{
		}

		public ImageBorder(ImageBorderType type, Color color)
		{
			// The painter is still null here, so SetType starts with no base color and no ambient
			// to carry over.
			SetType(type, false);
			
			// The color given here sets BorderColor, not BaseColor.
			if (!color.IsEmpty)
				painter.BorderColor = color;
		}

		/// <summary>
		/// Loads a skin from a .resources file, matching the extension without regard to case. Any
		/// other extension leaves _painter null and ends in the exception below. The text file name
		/// is the file's base name plus ".txt".
		/// </summary>
		public ImageBorder(string fileName)
		{
			entry = -1;
			
			AdornmentBase _painter = null;

			string ext = Path.GetExtension( fileName).ToLower( CultureInfo.CurrentCulture);

			// The adornment created here belongs to this instance alone, so Dispose must free it.
			externalPainter = false;

			if (ext == ".resources")
			{
				EmbeddedResource presenter = new EmbeddedResource(null,fileName);

            _painter = 
					new StockBorderAdornment(presenter,null,presenter,BorderImageFile,Path.GetFileNameWithoutExtension(fileName) + ".txt",
              null);
				
				// The stock adornment has already been built from the presenter, so the presenter
				// is released at once.
				presenter.Dispose();					
			}

			if (_painter != null)
			{
				painter = _painter.CloneBorder();
				painterBase = _painter;
			}
			else
			{
				throw new Exception();
			}
		}
 
		/// <summary>
		/// Releases the painter's attributes, and the source adornment only when this instance owns
		/// it; adornments from the shared table stay alive for other instances.
		/// </summary>
		void IDisposable.Dispose()
		{
			painter.ReleaseAttributes();

			if (!externalPainter)
				painterBase.Dispose();
		}
		
		/// <summary>
		/// Switches to the border type whose integer value indexes the shared table. The color and
		/// ambient are read before the optional Dispose so they can be put back on the new clone.
		/// With bCleanUp false (first use from a constructor), nothing is disposed.
		/// </summary>
		void SetType( ImageBorderType type, bool bCleanUp)
		{
			int entry = (int)type;

			Color clrBack = Color.Empty;

			IFrameAmbient ambient = null;
	
			if (this.painter != null)
			{
				clrBack = painter.BaseColor;
				ambient = painter.FrameAmbient;
			}			

			if (bCleanUp)
				((IDisposable)this).Dispose();

			this.type       = type;
			this.entry = entry;

			BorderDescriptor descriptor = ImageBorder.data[entry];

			AdornmentBase adornment;

			// A descriptor that already holds an adornment is reused instead of reading the
			// resources again.
			if (descriptor.adornment != null)
			{
				adornment = descriptor.adornment;
			}
			else
			{
				// The image name comes from the requested type, while the resource folder comes
				// from descriptor.type. For an entry remapped to Arch, images are read from the
				// Arch folder under the remapped entry's own name.
				string imageName = type.ToString();

				IResourceSource source = new EmbeddedResource("Res.", descriptor.type.ToString());

				IResourceSource images = source;

				string text;

				// An optional border.txt in the folder replaces the source with an overriding one
				// built from its text.
				AdornmentBase.ReadText(source, "border.txt", out text);

				if (!string.IsNullOrEmpty(text))
					source = AdornmentHelper.Override(source, text);

				adornment = new StockBorderAdornment(source, null, images, imageName, null, null);

				// Hands the new adornment to the shared descriptor, so later instances of this
				// type can find it.
				if (initd)
					ImageBorder.data[entry].Initialize(adornment);

				images.Dispose();

				// When border.txt produced a separate source, both objects are disposed; otherwise
				// they are the same object and are disposed once.
				if (source != images)
					source.Dispose();
			}

			this.painter   = adornment.CloneBorder();
			this.painterBase = adornment;

			// From here on painterBase comes from the shared table and is never disposed by this
			// instance.
			externalPainter = true;

			if (!clrBack.IsEmpty)
				this.painter.BaseColor = clrBack;

			this.painter.FrameAmbient = ambient;

			this.SetExtraInfo();
		}
		
		// paints one horizontal row of the frame: left corner, tiled center and right corner
		void DrawRow(ref PaintInfo pi, ref Rectangle r, ref BorderLayout layout, BorderCell left, BorderCell center, BorderCell right, out int height, out int rightHeight)
		{
			// Row height is taken from the left cell, or from the tallest of the three cells when
			// drawing into an off-screen bitmap. Bottom rows are recognized by the BottomRow bit
			// of the left cell.
			Size sizeLeft   = painter.GetCellSize(left);
			Size sizeCenter = painter.GetCellSize(center);
			Size sizeRight  = painter.GetCellSize(right);

			bool bottom = (left & BorderCell.BottomRow) != 0;

			int wLeft = sizeLeft.Width;
			int hLeft = sizeLeft.Height;

			int top = layout.top;

			Rectangle rBar = new Rectangle( r.Left, top, wLeft, hLeft);

			// Lower limit for bottom-row cells so they never rise into the top row already drawn.
			int minTop = layout.topHeight;

			Bitmap bmpBar = null;

			IGraphicsEx gExBack = null;

			Point location = rBar.Location;

			// Bottom-bar mode paints the row into a temporary bitmap as tall as the tallest cell.
			// The row is drawn at the origin with its bottom edge at hLeft, and is copied to the
			// real surface afterwards.
			if ((pi.paintBar & PaintBarFlags.Bottom) != 0)
			{
				hLeft = Math.Max( Math.Max( sizeLeft.Height, sizeCenter.Height), sizeRight.Height);

				bmpBar = new Bitmap( r.Width, hLeft);

				gExBack = pi.gx;

				pi.gx = new GraphicsEx( Graphics.FromImage( bmpBar));

				rBar.X = 0;
				rBar.Y = 0;

				top = hLeft;

				minTop = 0;
			}

			// Bottom cells are aligned to the bottom edge: with top 100 and a cell 8 high, Y is
			// 92; if the top row is 95 deep, Y is clamped to 95.
			if (bottom)
				rBar.Y = Math.Max( top - sizeLeft.Height, minTop);

			painter.Draw( pi.gx, left, ref rBar);

			rBar.Offset( wLeft, 0);

			// The center cell is tiled across the width left between the two corners.
			rBar.Width = r.Width - wLeft - sizeRight.Width;
			rBar.Height = sizeCenter.Height;

			if (bottom)
				rBar.Y = Math.Max( top - sizeCenter.Height, minTop);

			// Bottom rows start the tiling at tileOffset.Height and top rows at tileOffset.Top.
			painter.DrawTiled( pi.gx, center, ref rBar, bottom ? painterBase.tileOffset.Height : painterBase.tileOffset.Top, true);

			rBar.X = rBar.Right;
			rBar.Size = sizeRight;

			if (bottom)
				rBar.Y = Math.Max( top - sizeRight.Height, minTop);

			painter.Draw( pi.gx, right, ref rBar);

			height = hLeft;
			rightHeight = sizeRight.Height;

			// With Measure set, the widest corners seen so far are recorded in the layout.
			if ((layout.flags & BorderFlags.Measure) != 0)
			{
				layout.leftWidth = Math.Max( layout.leftWidth, wLeft);
				layout.rightWidth = Math.Max( layout.rightWidth, sizeRight.Width);
			}

			if (gExBack != null)
			{
				// The captured location holds the row's bottom edge for bottom rows, so the bitmap
				// is moved up by its own height before it is copied back.
				if (bottom)
					location.Y -= hLeft;

				gExBack.DrawImage( bmpBar, location.X, location.Y);

				((IDisposable)pi.gx).Dispose();

				// Restores the caller's graphics wrapper after the temporary one has been
				// disposed.
				pi.gx = gExBack;
				
				bmpBar.Dispose();
			}
		}

		// paints one vertical side of the frame
    int DrawColumn(ref PaintInfo pi, ref Rectangle bounds, int barTop, BorderCell cell, ref BorderLayout layout)
		{
			// Tiles one side cell down the given bounds. The cell height is returned even when
			// there is nothing to draw.
			Size sizeCell = painter.GetCellSize( cell);

			if (bounds.Height <= 0)
				return sizeCell.Height;

			int offset;

			// The Left cell starts its tiling at tileOffset.Left; every other cell starts at
			// tileOffset.Width.
			if (cell != BorderCell.Left)
				offset = painterBase.tileOffset.Width;
			else
				offset = painterBase.tileOffset.Left;

			// Right-side columns arrive with X at the frame's right edge, so they move left by the
			// cell width to stay inside.
			if ((cell & BorderCell.RightSide) != 0)
			{
				bounds.X -= sizeCell.Width;
			}

			bounds.Width = sizeCell.Width;

			Bitmap bmpBar = null;

			IGraphicsEx gExBack = null;

			Point location = bounds.Location;

			// Bottom-bar mode: the column is drawn into a bitmap of its own size and then copied
			// to its real position.
			if ((pi.paintBar & PaintBarFlags.Bottom) != 0)
			{
				bmpBar = new Bitmap( sizeCell.Width, bounds.Height);

				gExBack = pi.gx;

				pi.gx = new GraphicsEx( Graphics.FromImage( bmpBar));

				bounds.X = 0;
				bounds.Y = 0;
			}
			
			painter.DrawTiled( pi.gx, cell, ref bounds, offset, false);

			if (gExBack != null)
			{
				gExBack.DrawImage( bmpBar, location.X, location.Y);

				((IDisposable)pi.gx).Dispose();

				pi.gx = gExBack;

				bmpBar.Dispose();
			}

			return sizeCell.Height;
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string AssemblyName
		{
			// Returns the simple name of the assembly that defines this type; the setter does
			// nothing with the value.
			get
			{
				return this.GetType().Assembly.GetName().Name;
			}
			set
			{
			}
		}

		[SfxDescription("ImageBorder.Color")]
		[NotifyParentProperty(true)]
		public Color Color
		{
			get
			{
				return painter.BorderColor;
			}
			// Sets the painter's BorderColor and tells the host; the host is told with both
			// arguments false, while a type change passes true for both.
			set
			{
				painter.BorderColor = value;

				if (adornmentHost != null)
					adornmentHost.OnAdornmentDirty(false, false);
			}
		}

		[SfxDescription("ImageBorder.Type")]
		[NotifyParentProperty(true)]
		[DefaultValue(ImageBorderType.RoundedShadow)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ImageBorderType Type
		{
			get
			{
				return type;
			}
			// An unchanged type returns early. Otherwise the old painter is disposed and rebuilt.
			set
			{
				if (type == value)
					return;

				SetType(value, true);

				if (adornmentHost != null)
					adornmentHost.OnAdornmentDirty(true, true);
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public IBorderPainter GetPainter(Color colorExternal)
		{
			painter.UpdateTint(painterBase, colorExternal);

			return painter;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeColor()
		{
			return !painter.BaseColor.IsEmpty;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAssemblyName()
		{
			return false;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetColor()
		{
			Color = Color.Empty;
		}

		/// <summary>
		/// Paints the skin onto a plain Graphics. bNoBack skips the background fill, so only the
		/// gradient, external mask, frame and tint are drawn.
		/// </summary>
		public void Draw(Graphics g, Rectangle r, Color clrExternal)
		{
			GraphicsEx gx = new GraphicsEx(g);

			AdornmentInfo ai = new AdornmentInfo();

			ai.bNoBack = true;
			ai.clrExternal = clrExternal;

			PaintInfo pi = new PaintInfo();

			pi.adornment = this;
			pi.gx = gx;
			pi.adornmentInfo = ai;

			((IAdornment)this).Draw(AdornmentItem.Background, gx, ref r, ref ai, ref pi);

			// Detaches the caller's Graphics from the wrapper once painting is done.
			gx.Graphics = null;
		}

		/// <summary>
		/// Paints one adornment item with the wrapper's smoothing switched off, and restores the
		/// smoothing afterwards. For a table-backed type, painting holds that type's mutex when the
		/// table provides one; the finally block releases it even if painting throws. Paint is
		/// always returned.
		/// </summary>
		AdornmentFlags IAdornment.Draw(AdornmentItem adornment, IGraphicsEx gEx, ref Rectangle r, ref AdornmentInfo ai,ref PaintInfo pi)
		{
			SmoothFlags smooth = gEx.Smooth;

			gEx.Smooth = 0;

			Mutex mutex = null;
			
			if (initd && (this.entry != -1))
			{
				mutex = data[this.entry].mutex;

				if (mutex != null)
				{
					mutex.WaitOne();
                }
			}

			try
			{
				switch (adornment)
				{
				case AdornmentItem.Background:
					Draw(ref ai, ref pi, ref r, true);
					break;

				case AdornmentItem.DockArea:
					Draw(ref pi, ref r, (DockArea)ai.nParam, ref ai);
					break;

				case AdornmentItem.Foreground:
					// The Foreground item draws the inner frame only for skins flagged
					// InternalRect.
					if ((painterBase.flags & PainterFlags.InternalRect) != 0)
					{
						DrawInner(ref pi, ref r, ref ai);
					}

					break;
				}
			}
			finally
			{
				if (mutex != null)
				{
					mutex.ReleaseMutex();
				}
			}

			gEx.Smooth = smooth;

			return AdornmentFlags.Paint;
		}
	
		/// <summary>
		/// Computes layout for one item. For Background, the inner rectangle is the outer one
		/// offset by clientMargin, unless the skin masks outside the control. For DockArea, n
		/// carries the dock area.
		/// </summary>
		void IAdornment.RecalcLayout(AdornmentItem adornment, ref Rectangle rOuter, ref Rectangle rInner, int n)
		{
			switch (adornment)
			{
				case AdornmentItem.Background:
					if ((adornmentHost != null) && (painterBase.elements != null))
					{
						ElementAdornment[] elements = painterBase.elements;

						for (int i = 0; i < elements.Length; i++)
						{
							ElementAdornment element = elements[i];

							element.RenderToHost( adornmentHost);
						}
					}

					if ((painterBase.flags & PainterFlags.MaskExternal) == 0)
					{
						rInner = painter.OffsetRect( ref rOuter, ref painterBase.clientMargin);

						// Without an external mask, TryGetInnerRect runs only when n is 0. With
						// MaskExternal set, it runs only when n is not 0.
						if (n == 0)
							painter.TryGetInnerRect( ref rOuter, true, painterBase);
					}
					else if (n != 0)
						painter.TryGetInnerRect( ref rOuter, true, painterBase);
					break;
				case AdornmentItem.DockArea:
					RecalcLayout( ref rOuter, ref rInner, (DockArea)n);
					break;
				case AdornmentItem.Foreground:
					if ((painterBase.flags & PainterFlags.InternalRect) != 0)
						RecalcLayout( ref rOuter);
					break;
			}
		}

		void IAdornment.GetInternalOffset( IAdornment sender, DockArea userArea, out int o, out int s)
		{
			// Docked panels along vertical areas use the top and height of vertBar. Horizontal
			// areas use the left and width of horzBar.
			if (AdornmentHelper.IsVertical(userArea))
			{
				o = painterBase.vertBar.Top;
				s = painterBase.vertBar.Height;
			}
			else
			{
				o = painterBase.horzBar.Left;
				s = painterBase.horzBar.Width;
			}
		}

		/// <summary>
		/// System is always set. Advanced comes from AdvancedDib and Internal from InternalLine;
		/// Mask is set unless the mask is drawn outside the control.
		/// </summary>
		AdornmentFlags IAdornment.Flags
		{
			get
			{
				AdornmentFlags flags = AdornmentFlags.System;

				if ((painterBase.flags & PainterFlags.AdvancedDib) != 0)
				{
					flags |= AdornmentFlags.Advanced;
				}

				if ((painterBase.flags & PainterFlags.MaskExternal) == 0)
				{
					flags |= AdornmentFlags.Mask;
				}
				
				if ((painterBase.flags & PainterFlags.InternalLine) != 0)
				{
					flags |= AdornmentFlags.Internal;
				}

				return flags;
			}
		}

		IAdornmentHost IAdornment.Host
		{
			// The value is dereferenced at once, so a null host throws here.
			set
			{
				this.adornmentHost = value;

				painter.FrameAmbient = value.FrameAmbient;

				SetExtraInfo();
			}
	
			get
			{
				return adornmentHost;
			}
		}
		
		/// <summary>
		/// The host gets the skin's background element color only when both Matte and Alpha are
		/// set; otherwise it gets 0. Without a host, nothing is sent.
		/// </summary>
		void SetExtraInfo()
		{
			ElementColor ec;

			if (adornmentHost == null)
				return;

			if ((this.painterBase.flags & (PainterFlags.Matte | PainterFlags.Alpha)) != (PainterFlags.Matte | PainterFlags.Alpha))
				ec = 0;
			else
				ec = painterBase.background;

			adornmentHost.SetElementInfo( AdornmentElement.Background, ec);
		}

		// paints the whole frame: top row, both sides and bottom row
		void DrawFrame(ref PaintInfo pi, ref Rectangle r, ref BorderLayout layout)
		{
			int heightLeft, heightRight;

			// Draws the top row, both side columns and the bottom row inside the adjusted
			// rectangle. The row heights measured here are stored in the layout for the later
			// steps.
			Rectangle rBar = new Rectangle(0, 0, 0, 0);

			painter.AdjustRect( ref r, painterBase);

			DrawRow(ref pi, ref r, ref layout, layout.topLeft, layout.topCenter, layout.topRight, out heightLeft, out heightRight);

			layout.topHeight = Math.Max( heightLeft, heightRight);

			rBar.X = r.Left;
			rBar.Y = r.Top + heightLeft;
			// The left column fills the gap between the corners: if r is 200 high, the top-left
			// corner 30 and the bottom-left corner 20, the column starts at r.Top + 30 and is 150
			// high.
			rBar.Height = r.Height - (heightLeft + painter.GetCellSize( layout.bottomLeft).Height);

			int innerLeft = DrawColumn( ref pi, ref rBar, heightLeft, layout.left, ref layout);

			// X starts at the right edge; DrawColumn moves right-side cells left by their width.
			rBar.X = r.Right;
			rBar.Y = r.Top + heightRight;
			rBar.Height = r.Height - (heightRight + painter.GetCellSize( layout.bottomRight).Height);

			DrawColumn( ref pi, ref rBar, heightLeft, layout.right, ref layout);

			heightLeft += innerLeft;

			// layout.inner ends up as the top-left height plus the left cell height.
			layout.inner = heightLeft;

			// Bottom rows align to layout.top, so it is moved to the frame's bottom edge before
			// the bottom row is drawn.
			layout.top = r.Bottom;

			DrawRow(ref pi, ref r, ref layout, layout.bottomLeft, layout.bottomCenter, layout.bottomRight, out heightLeft, out heightRight);

			layout.bottomHeight = Math.Max( heightLeft, heightRight);
		}
		
		/// <summary>
		/// Paints the full skin in this order: gradient, external mask, background, frame, then
		/// elements. ai.rBack receives the background rectangle, which docked-panel painting later
		/// splits up.
		/// </summary>
		void Draw(ref AdornmentInfo ai,ref PaintInfo pi,ref Rectangle surroundingrect, bool drawElements)
		{
            Rectangle r = surroundingrect;

			// gradient behind the frame
			if ((painterBase.flags & PainterFlags.GradientList) != 0)
			{
				// The gradient fills only the cells computed from gradientSegments. It starts at
				// BaseColor, or at the ambient's background color when BaseColor is empty.
				// FrameAmbient must implement IAmbientDisplay for the cast to work.
				Rectangle[] cells = painter.ComputeCells( painterBase.gradientSegments, surroundingrect);

				if (cells != null)
				{
					Color start;

					if (painter.BaseColor.IsEmpty)
						start = ((IAmbientDisplay)painter.FrameAmbient).GetElementColor( painterBase.background);
					else
						start = painter.BaseColor;

					Color finish = ((IAmbientDisplay)painter.FrameAmbient).GetElementColor( painterBase.gradientColor);

					Brush gradient = new LinearGradientBrush( r, start, finish, painterBase.gradientMode);

					pi.gx.FillRectangles( gradient, cells);

					gradient.Dispose();
				}
			}

			painter.UpdateTint( painterBase, ai.clrExternal);

			painter.AdjustRect( ref surroundingrect, painterBase);

			// dw and dh record how much AdjustRect trimmed the width and height.
			int dw = r.Width - surroundingrect.Width;
			int dh = r.Height - surroundingrect.Height;

      // paint external mask (outside control)
      if (ai.clrExternal != Color.Transparent)
			{
				Brush brush = new SolidBrush(ai.clrExternal);
                Rectangle dummyRect = painterBase.externalMargin;

				Rectangle fillRect;

				if (dummyRect.Top != 0)
				{
					fillRect = new Rectangle(r.Left, r.Top, r.Width, dummyRect.Top);

					pi.gx.FillRectangle(brush, fillRect);
                }

				if (dummyRect.Left != 0)
				{
					fillRect = new Rectangle(r.Left, r.Top, dummyRect.Left, r.Height);

					pi.gx.FillRectangle(brush, fillRect);
                }

				if (dummyRect.Height != 0)
				{
					fillRect = new Rectangle(r.Left, r.Bottom - dummyRect.Height - dh, r.Width, dummyRect.Height + dh);

					pi.gx.FillRectangle( brush, fillRect);
                }

				if (dummyRect.Width != 0)
				{
					fillRect = new Rectangle( r.Right - dummyRect.Width - dw, r.Top, dummyRect.Width + dw, r.Height);

					pi.gx.FillRectangle(brush, fillRect);
                }

				brush.Dispose();

				if ((painterBase.flags & PainterFlags.ExternalCorners) != 0)
					painter.Paint( ref pi, ref r);
            }

			Rectangle backrect = painter.OffsetRect( ref surroundingrect, ref painterBase.clientMargin);

			// paint background					
			if (!ai.bNoBack)
			{
				// When both adornments match, one fill is enough. Otherwise a partly transparent
				// back color first fills with ai.adornmentBack, and any non-zero alpha then paints
				// pi.adornmentBack over it. Alpha 255 uses only the second fill, and alpha 0 only
				// the first.
				if (ai.adornmentBack == pi.adornmentBack)
				{
					AdornmentHelper.FillBackground( ref pi, ref backrect, pi.adornmentBack, ai.clrBack);
				}
				else
				{
					if (ai.clrBack.A != 255)
						AdornmentHelper.FillBackground( ref pi, ref backrect, ai.adornmentBack, ai.clrBack);

					if (ai.clrBack.A != 0)
						AdornmentHelper.FillBackground( ref pi, ref backrect, pi.adornmentBack, ai.clrBack);
				}
			}

			ai.rBack = backrect;

			// paint frame
			BorderLayout iiPaint = new BorderLayout();

			iiPaint.flags = 0;
			iiPaint.inner = 0;
			iiPaint.top = surroundingrect.Top;
			iiPaint.start = ai.clrBack;
			iiPaint.finish = ai.clrExternal;

			iiPaint.topLeft = BorderCell.TopLeft;
			iiPaint.topCenter = BorderCell.Top;
			iiPaint.topRight = BorderCell.TopRight;

			iiPaint.bottomLeft = BorderCell.BottomLeft;
			iiPaint.bottomCenter = BorderCell.Bottom;
			iiPaint.bottomRight = BorderCell.BottomRight;

			iiPaint.left = BorderCell.Left;
			iiPaint.right = BorderCell.Right;

			DrawFrame(ref pi, ref surroundingrect, ref iiPaint);

			if (drawElements && (ai.host != null) && (painterBase.elements != null))
			{
				ElementAdornment[] es = painterBase.elements;

				for (int i = 0; i < es.Length; i++)
				{
					ElementAdornment s = es[i];

					s.RenderWithin( ai.host, pi.gx, ref surroundingrect);
				}
			}

			// Runs after the frame and elements are drawn, with false as its second argument,
			// whereas RecalcLayout passes true.
			painter.TryGetInnerRect( ref surroundingrect, false, painterBase);
    }
		
		/// <summary>
		/// Paints the separator for one docked panel and shrinks surroundingrect by the space it
		/// takes. With an external mask, it fills a mask strip on the client side and draws a full
		/// frame around the panel instead of a bar.
		/// </summary>
		void Draw(ref PaintInfo pi,ref Rectangle surroundingrect,DockArea area, ref AdornmentInfo ai)
		{
			Rectangle dummyRect;

			int width;

      if ((painterBase.flags & PainterFlags.MaskExternal) != 0)
			{
				int size, position;

				if (AdornmentHelper.IsVertical(area))
				{
					size = painterBase.maskWidth;

					surroundingrect.Width -= size;

					// A right-docked panel has the mask on its left, so the strip sits at the old
					// X and the panel moves right. A left-docked panel has its strip at the new
					// right edge.
					if (area == DockArea.Right)
					{
						position = surroundingrect.X;

						surroundingrect.X += size;
					}
					else
						position = surroundingrect.Right;

					dummyRect = new Rectangle(position, surroundingrect.Y, size, surroundingrect.Height);
				}
				else
				{
					size = painterBase.maskHeight;

					surroundingrect.Height -= size;

					if (area == DockArea.Bottom)
					{
						position = surroundingrect.Y;

						surroundingrect.Y += size;
					}
					else
						position = surroundingrect.Bottom;

					dummyRect = new Rectangle(surroundingrect.X, position, surroundingrect.Width, size);
				}

				AdornmentHelper.FillBackground( ref pi, ref dummyRect, null, ai.clrExternal);

				Draw(ref ai, ref pi, ref surroundingrect, false);
				return;
			}

			// Carves the panel's share out of ai.rBack. Example: rBack at X 10, a left panel at X
			// 10 and 80 wide, panelInset.Left 4 and panelSpacing.Left 2 give a fill 84 wide; rBack
			// then moves by 86 to X 96.
			dummyRect = ai.rBack;

			if (AdornmentHelper.IsVertical(area))
			{
				if (area == DockArea.Left)
				{
					if ((painterBase.flags & PainterFlags.InternalLine) != 0)
					{
						dummyRect.Width = surroundingrect.Left - dummyRect.Left + surroundingrect.Width;

						width = dummyRect.Width;
					}
					else
					{
						dummyRect.Width = surroundingrect.Left - dummyRect.Left + surroundingrect.Width;

						dummyRect.Width += painterBase.panelInset.Left;

						width = dummyRect.Width + painterBase.panelSpacing.Left;
					}

					ai.rBack.X += width;
				}
				else
				{
					// A right panel's fill runs from its left edge to rBack's right edge, minus
					// the inset, and is placed flush with that right edge.
					dummyRect.Width = dummyRect.Right - surroundingrect.Right + surroundingrect.Width - painterBase.panelInset.Width;

					dummyRect.X = ai.rBack.Right - dummyRect.Width;

					width = dummyRect.Width + painterBase.panelSpacing.Width;
				}

				ai.rBack.Width -= width;
			}
			else
			{
				if (area == DockArea.Top)
				{
					if ((painterBase.flags & PainterFlags.InternalLine) != 0)
					{
						dummyRect.Height = surroundingrect.Top - dummyRect.Top + surroundingrect.Height;

						width = dummyRect.Height;
					}
					else
					{
						dummyRect.Height = surroundingrect.Top - dummyRect.Top + surroundingrect.Height;

						dummyRect.Height += painterBase.panelInset.Top;

						width = dummyRect.Height + painterBase.panelSpacing.Top;
					}

					ai.rBack.Y += width;
				}
				else
				{
					dummyRect.Height = dummyRect.Bottom - surroundingrect.Bottom + surroundingrect.Height - painterBase.panelInset.Height;

					dummyRect.Y = ai.rBack.Bottom - dummyRect.Height;

					width = dummyRect.Height + painterBase.panelSpacing.Height;
				}

				ai.rBack.Height -= width;
			}

			if (!ai.bNoBack)
				AdornmentHelper.FillBackground( ref pi, ref dummyRect, pi.adornmentBack, ai.clrBack);

			dummyRect = surroundingrect;

			// The bar is drawn as a top cap, a tiled middle and a bottom cap. It reaches
			// vertBar.Top above the panel and vertBar.Height below it, and its X comes from
			// maskWidth for left panels or vertBar.Left for right panels.
			if (AdornmentHelper.IsVertical(area))
			{
				if (!ai.bNoAdornment)
				{
					Size sizeTop = painter.GetCellSize( BorderCell.VertBarTop);
					Size sizeBottom = painter.GetCellSize( BorderCell.VertBarBottom);

					if (area == DockArea.Left)
						dummyRect.X = dummyRect.Right - painterBase.maskWidth;
					else
						dummyRect.X += painterBase.vertBar.Left;

					dummyRect.Y -= painterBase.vertBar.Top;
					dummyRect.Size = sizeTop;

					painter.Draw( pi.gx, BorderCell.VertBarTop, ref dummyRect);

					dummyRect.Y += sizeTop.Height;

					dummyRect.Height = surroundingrect.Height + painterBase.vertBar.Top + painterBase.vertBar.Height - (sizeTop.Height + sizeBottom.Height);

					dummyRect.Width = painter.GetCellSize( BorderCell.VertBar).Width;

					painter.DrawTiled( pi.gx, BorderCell.VertBar, ref dummyRect, painterBase.tileOffset.Left, false);

					dummyRect.Y = surroundingrect.Bottom - sizeBottom.Height + painterBase.vertBar.Height;
					dummyRect.Size = sizeBottom;

					painter.Draw( pi.gx, BorderCell.VertBarBottom, ref dummyRect);
				}

				// The panel gives up the bar's width; a right-docked panel keeps its right edge,
				// so its X moves instead. RecalcLayout applies the same correction.
				int barWidth = painterBase.vertBar.Width;

				if (area == DockArea.Right)
					surroundingrect.X += barWidth;

				surroundingrect.Width -= barWidth;
			}
			else
			{
				// Horizontal version of the bar, using the horzBar metrics and the HorzBar cells.
				if (!ai.bNoAdornment)
				{
					Size sizeLeft = painter.GetCellSize( BorderCell.HorzBarLeft);
					Size sizeRight = painter.GetCellSize( BorderCell.HorzBarRight);

					if (area == DockArea.Top)
						dummyRect.Y = dummyRect.Bottom - painterBase.maskHeight;
					else
						dummyRect.Y += painterBase.horzBar.Top;

					dummyRect.X -= painterBase.horzBar.Left;
					dummyRect.Size = sizeLeft;

					painter.Draw( pi.gx, BorderCell.HorzBarLeft, ref dummyRect);

					dummyRect.X += sizeLeft.Width;

					dummyRect.Width = surroundingrect.Width + painterBase.horzBar.Left + painterBase.horzBar.Width - (sizeLeft.Width + sizeRight.Width);

					dummyRect.Height = painter.GetCellSize( BorderCell.HorzBar).Height;

					painter.DrawTiled( pi.gx, BorderCell.HorzBar, ref dummyRect, painterBase.tileOffset.Left, true);

					dummyRect.X = surroundingrect.Right - sizeRight.Width + painterBase.horzBar.Width;
					dummyRect.Size = sizeRight;

					painter.Draw( pi.gx, BorderCell.HorzBarRight, ref dummyRect);
				}

				int barHeight = painterBase.horzBar.Height;

				if (area == DockArea.Bottom)
					surroundingrect.Y += barHeight;

				surroundingrect.Height -= barHeight;
			}
		}

		/// <summary>
		/// Draws the inner frame. A nested adornment on the painter is drawn as its background with
		/// the painter's border color standing in for the external color, which is restored
		/// afterwards.
		/// </summary>
		void DrawInner(ref PaintInfo pi, ref Rectangle surroundingrect, ref AdornmentInfo ai)
		{
			IAdornment content = painter.Adornment;

			if (content != null)
			{
				Color clrExternal = ai.clrExternal;

				ai.clrExternal = painter.BorderColor;

				content.Draw( AdornmentItem.Background, pi.gx, ref surroundingrect, ref ai, ref pi);

				ai.clrExternal = clrExternal;
				return;
			}

			painter.AdjustRect( ref surroundingrect, painterBase);

			BorderCell top, left, right, bottom;

      // Skins flagged InternalRectExtra have dedicated inner edge cells; the others reuse the bar
      // cells for the edges.
      if ((painterBase.flags & PainterFlags.InternalRectExtra) != 0)
			{
				top    = BorderCell.InnerTop;
				left   = BorderCell.InnerLeft;
				right  = BorderCell.InnerRight;
				bottom = BorderCell.InnerBottom;
			}
			else
			{
				top    = BorderCell.HorzBar;
				left   = BorderCell.VertBar;
				right  = BorderCell.VertBar;
				bottom = BorderCell.HorzBar;
			}

			BorderLayout s = new BorderLayout();

			s.flags = BorderFlags.Inner;

			// A fill is needed only when the back color is visible and differs from the external
			// color. It also turns on Measure, so the rows record corner widths.
			bool fill = (ai.clrBack != ai.clrExternal) && (ai.clrBack != Color.Transparent);

			if (fill)
				s.flags |= BorderFlags.Measure;

			s.inner = 0;
			s.top = surroundingrect.Top;
			s.start = ai.clrBack;
			s.finish = ai.clrExternal;

			s.topLeft      = BorderCell.InnerTopLeft;
			s.topCenter    = top;
			s.topRight     = BorderCell.InnerTopRight;

			s.bottomLeft   = BorderCell.InnerBottomLeft;
			s.bottomCenter = bottom;
			s.bottomRight  = BorderCell.InnerBottomRight;

			s.left  = left;
			s.right = right;

			if (fill)
			{
				// The inner segments are filled before the frame so the frame images are drawn on
				// top of the fill.
				Rectangle[] cells = painter.ComputeCells( painterBase.innerSegments, surroundingrect);

				if (cells != null)
				{
					Brush brush = new SolidBrush(ai.clrBack);

					pi.gx.FillRectangles( brush, cells);

					brush.Dispose();
				}
			}

			DrawFrame(ref pi, ref surroundingrect, ref s);

			// Shrinks the rectangle to the content area after painting.
			RecalcLayout( ref surroundingrect);
		}

		/// <summary>
		/// Layout version of the docked-panel Draw. The client rectangle loses the mask or bar
		/// size, and the entry rectangle loses the panel spacing; for Right and Bottom, both
		/// origins move as well. Example: a right bar 6 wide moves X by 6 and cuts the width by 6.
		/// </summary>
		void RecalcLayout(ref Rectangle surroundingrect, ref Rectangle rentry, DockArea userArea)
		{
			int internalcorrection;
			int partcorrection = 0;
			bool maskExternal = (painterBase.flags & PainterFlags.MaskExternal) != 0;

			// With an external mask, the inner rectangle is applied before the panel corrections.
			if (maskExternal)
				painter.TryGetInnerRect( ref surroundingrect, true, painterBase);
			
			if (AdornmentHelper.IsVertical(userArea))
			{
				if (maskExternal)
					internalcorrection = painterBase.maskWidth;
				else
					internalcorrection = painterBase.vertBar.Width;

				if (userArea == DockArea.Right)
				{
					partcorrection = painterBase.panelSpacing.Width;

					surroundingrect.X += internalcorrection;
					rentry.X += partcorrection;
				}
				else
					partcorrection = painterBase.panelSpacing.Left;

				surroundingrect.Width -= internalcorrection;
				rentry.Width -= partcorrection;
			}
			else
			{
				if (maskExternal)
					internalcorrection = painterBase.maskHeight;
				else
					internalcorrection = painterBase.horzBar.Height;

				if (userArea == DockArea.Bottom)
				{
					partcorrection = painterBase.panelSpacing.Height;

					surroundingrect.Y += internalcorrection;
					rentry.Y += partcorrection;
				}
				else
					partcorrection = painterBase.panelSpacing.Top;

				surroundingrect.Height -= internalcorrection;
				rentry.Height -= partcorrection;
			}
		}

		/// <summary>
		/// Content rectangle of the inner frame. A nested adornment computes it through its own
		/// Background layout with n 0, working on a copy used as its inner rectangle; otherwise
		/// contentMargin is applied.
		/// </summary>
		void RecalcLayout( ref Rectangle surroundingrect)
		{
			IAdornment e = painter.Adornment;

			if (e != null)
			{
				Rectangle r;

				r = surroundingrect;

				e.RecalcLayout( AdornmentItem.Background, ref surroundingrect, ref r, 0);
			}
			else				
				surroundingrect = painter.OffsetRect( ref surroundingrect, ref painterBase.contentMargin);
		}
	}
}
