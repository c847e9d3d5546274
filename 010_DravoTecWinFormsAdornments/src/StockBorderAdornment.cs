using System;
using System.Drawing;
using System.Drawing.Imaging;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Adornments
{
	#region StockBorderAdornment

	internal sealed class StockBorderAdornment : AdornmentBase, IDisposable
	{
		internal SpriteSheet BorderSheet;
		internal SpriteSheet MaskSheet;
		private static BorderStyleImages roundImages;
		private static BorderStyleImages squareImages;

		/// <summary>
		/// Initializes a new instance of the <see cref="StockBorderAdornment"/> class.
		/// </summary>
		/// <param name="ambient">Not used.</param>
		/// <param name="control">Not used.</param>
		/// <param name="resources">The resources holding the images.</param>
		/// <param name="uniqueId">The unique id.</param>
		/// <param name="imgName">Name of the img.</param>
		/// <param name="imgMask">Not used.</param>
		public StockBorderAdornment(
			IResourceSource ambient,
			IResourceSource control,
			IResourceSource resources,
			string uniqueId,
			string imgName,
			Bitmap imgMask
			)
		{
			InitPainter(resources, uniqueId, imgName);
			if ((paintFlags & PainterFlags.InternalRectObj) != 0)
			{
				paintFlags |= PainterFlags.StockLoaded;
			}
			else if ((paintFlags & PainterFlags.StockStyle) != 0)
			{
				MakeResLib();
				paintFlags |= PainterFlags.StockLoaded;
				BorderStyleImages images;
				if ((paintFlags & PainterFlags.RoundedRectStock) != 0)
					images = roundImages;
				else
					images = squareImages;
				// The border sheet takes the style's border image and the mask sheet takes its
				// mask image, with the same cell slots.
				BorderSheet.ApplyStyle(images, false);
				MaskSheet.ApplyStyle(images, true);
			}
			if ((paintFlags & PainterFlags.ExtractBitmaps) != 0)
			{
				// Every stock cell up to 26 gets a bitmap of its own without tiling. After that,
				// the padding-driven strips are skipped.
				for (BorderCell cell = BorderCell.FirstStock; (int)cell < 26; cell++)
				{
					BorderSheet.DrawCell(cell, false);
					MaskSheet.DrawCell(cell, false);
				}
				return;
			}
			// Only edges with padding are pre-tiled into strips.
			if (_padding.Left != 0)
				AdjustResLib(BorderCell.Left);
			if (_padding.Right != 0)
				AdjustResLib(BorderCell.Right);
			if (_padding.Top != 0)
				AdjustResLib(BorderCell.Top);
			if (_padding.Bottom != 0)
				AdjustResLib(BorderCell.Bottom);
		}

		/// <summary>
		/// Builds the tiled strip of the specified cell.
		/// </summary>
		/// <param name="cell">The cell.</param>
		private void AdjustResLib(BorderCell cell)
		{
			BorderSheet.DrawCell(cell, true);
			// The mask is tiled only when the mask scales with the border. Otherwise it keeps its
			// single cell.
			if ((paintFlags & PainterFlags.MaskScale) != 0)
				MaskSheet.DrawCell(cell, true);
		}

		/// <summary>
		/// Loads the border and mask images.
		/// </summary>
		/// <param name="resources">The resources.</param>
		protected override void LoadImages(IResourceSource resources)
		{
			Bitmap b = resources.GetBitmap("ImgBorder.bmp");
			Bitmap mask = resources.GetBitmap("ImgMask.bmp");
			// Black pixels in the mask become transparent, so only the shape is drawn.
			mask.MakeTransparent(Color.Black);
			BorderSheet = SpriteSheet.Load(resources, b);
			// If there is no cell table, the border sheet is left empty. The mask sheet then
			// borrows a clone of the border's cells so that both index alike.
			if (BorderSheet == null)
				BorderSheet = new SpriteSheet();
			MaskSheet = SpriteSheet.Load(resources, mask);
			// An empty border sheet has no cells, so the clone has none either.
			if (MaskSheet == null)
				MaskSheet = new SpriteSheet(BorderSheet, mask);
		}

		/// <summary>
		/// Loads the round and square stock images.
		/// </summary>
		private static void MakeResLib()
		{
			// Both styles are cached in static fields and are reloaded on every construction that
			// uses a stock style.
			IResourceSource res = new EmbeddedResource("Res.", "Stock");
			if (res.Has("Stock.txt"))
			{
				roundImages = new BorderStyleImages(res, "Round");
				squareImages = new BorderStyleImages(res, "Square");
				res.Close();
			}
			res.Dispose();
		}

		/// <summary>
		/// There is nothing to release. The static style images are shared between instances.
		/// </summary>
		public override void Dispose()
		{
		}

		void IDisposable.Dispose()
		{
			Dispose();
		}

		/// <summary>
		/// Gets a new painter.
		/// </summary>
		/// <returns></returns>
		public override BorderPainterBase GetPainter()
		{
			BorderImageAdornment painter = new BorderImageAdornment(this);
			if (!_lookColor.IsEmpty)
				painter.BaseColor = _lookColor;
			return painter;
		}

	}

	#endregion

	#region BorderStyleImages

	internal sealed class BorderStyleImages
	{
		internal Bitmap BorderImage;
		internal Bitmap MaskImage;
		internal Rectangle[] Cells;

		public BorderStyleImages(IResourceSource resources, string place)
		{
			BorderImage = resources.GetBitmap(String.Format("ImgBorder{0}.bmp", place));
			MaskImage = resources.GetBitmap(String.Format("ImgMask{0}.bmp", place));
			// Black pixels in the mask become transparent here too, so the style mask behaves like
			// the stock mask.
			MaskImage.MakeTransparent(Color.Black);
			Cells = SpriteSheet.LoadCells(resources);
		}
	}

	#endregion

	#region SpriteSheet

	internal sealed class SpriteSheet
	{
		private Rectangle[] parts;
		private Bitmap[] pieces;
		private Bitmap main;
		private Bitmap last;

		/// <summary>
		/// Initializes a new instance of the <see cref="SpriteSheet"/> class.
		/// </summary>
		/// <param name="rects">The rects.</param>
		/// <param name="b">The b.</param>
		private SpriteSheet(Rectangle[] rects, Bitmap b)
		{
			parts = rects;
			main = (last = b);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SpriteSheet"/> class.
		/// </summary>
		public SpriteSheet()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SpriteSheet"/> class.
		/// </summary>
		/// <param name="lib">The lib.</param>
		/// <param name="b">The b.</param>
		public SpriteSheet(SpriteSheet lib, Bitmap b)
			:
			this(lib.parts == null ? null : (Rectangle[])lib.parts.Clone(), b)
		{
		}

		/// <summary>
		/// Reads the cell rectangles.
		/// </summary>
		/// <param name="resources">The resources.</param>
		/// <returns></returns>
		public static Rectangle[] LoadCells(IResourceSource resources)
		{
			int count = resources.GetInt();
			// A count of -1 means no cell table is stored, and callers fall back to a default
			// sheet.
			if (count == -1)
				return null;
			// Slots skipped between listed indices stay empty. Each target must be at least the
			// current position, and below count.
			Rectangle[] result = new Rectangle[count];
			int length = resources.GetInt();
			int startIndex = 0;
			for (int index = 0; index < length; index++)
			{
				int target = resources.GetInt();
				while (startIndex < target)
				{
					result[startIndex] = Rectangle.Empty;
					startIndex++;
				}
				int x = resources.GetInt();
				int y = resources.GetInt();
				int width = resources.GetInt();
				int height = resources.GetInt();
				result[startIndex++] = new Rectangle(x, y, width, height);
			}
			return result;
		}

		/// <summary>
		/// Creates a sheet from the specified resources.
		/// </summary>
		/// <param name="resources">The resources.</param>
		/// <param name="maskImg">The mask img.</param>
		/// <returns></returns>
		public static SpriteSheet Load(IResourceSource resources, Bitmap maskImg)
		{
			Rectangle[] rects = LoadCells(resources);
			if (rects == null)
				return null;
			return new SpriteSheet(rects, maskImg);
		}

		/// <summary>
		/// Gets a value indicating whether this <see cref="SpriteSheet"/> is empty.
		/// </summary>
		/// <value><c>true</c> if empty; otherwise, <c>false</c>.</value>
		public bool IsEmpty
		{
			get
			{
				if (parts != null)
					return false;
				else
					return true;
			}
		}

		/// <summary>
		/// Applies the cells and image of the specified style.
		/// </summary>
		/// <param name="lib">The lib.</param>
		/// <param name="overBitmap">if set to <c>true</c> the mask image is used.</param>
		public void ApplyStyle(BorderStyleImages lib, bool overBitmap)
		{
			// Slots 0-14 keep the sheet's own cells and slots 15-22 take the style's cells. The
			// style must supply at most 8 cells, and the sheet at most 23, or Array.Copy throws.
			// An empty sheet has no cells of its own to keep.
			Rectangle[] newParts = new Rectangle[23];
			if (parts != null)
				Array.Copy(parts, 0, newParts, 0, parts.Length);
			Array.Copy(lib.Cells, 0, newParts, 15, lib.Cells.Length);
			last = overBitmap ? lib.MaskImage : lib.BorderImage;
			parts = newParts;
		}

		/// <summary>
		/// Gets the <see cref="SpriteFrame"/> with the specified part.
		/// </summary>
		/// <param name="part">The part.</param>
		/// <value></value>
		public SpriteFrame this[BorderCell part]
		{
			get
			{
				// Only the low five bits index the cell. The higher bits carry the Secondary and
				// tiling flags.
				int p = (int)part & 31;
				if (parts == null || p >= parts.Length)
					return new SpriteFrame(Rectangle.Empty, null);
				Bitmap res;
				// Once any cell has been copied out by DrawCell, each slot has its own bitmap, and
				// the Secondary flag is no longer consulted.
				if (pieces != null)
					res = pieces[p];
				else if ((part & BorderCell.Secondary) != 0)
					res = last;
				else
					res = main;
				return new SpriteFrame(parts[p], res);
			}
		}

		/// <summary>
		/// Copies the bitmap, repeating it until the destination is filled.
		/// </summary>
		/// <param name="main">The main.</param>
		/// <param name="bounds">The bounds.</param>
		/// <param name="dstBitmap">The DST bitmap.</param>
		/// <param name="horizontal">if set to <c>true</c> the copies are placed side by side.</param>
		private void CopyBitmap(Bitmap main, Rectangle bounds, Bitmap dstBitmap, bool horizontal)
		{
			int width = bounds.Width;
			int height = bounds.Height;

			int left = bounds.X;
			int top = bounds.Y;

			int mainX = 0;
			int mainY = 0;

			while (true)
			{
				// A pixel-by-pixel copy is slow, but it preserves the source's transparency
				// exactly. The source must contain the whole bounds rectangle.
				for (int xd = 0; xd < width && mainX + xd < dstBitmap.Width; xd++)
				{
					for (int yd = 0; yd < height; yd++)
					{
						Color color = main.GetPixel(xd + left, yd + top);
						dstBitmap.SetPixel(mainX + xd, mainY + yd, color);
					}
				}
				if (horizontal)
				{
					// With a zero-width or zero-height cell this loop would never end. Callers
					// only reach it with cells that have a non-empty size.
					mainX += width;
					if (mainX >= dstBitmap.Width)
						return;
				}
				else
				{
					mainY += height;
					if (mainY >= dstBitmap.Height)
						return;
				}
			}
		}

		/// <summary>
		/// Copies the specified cell into a bitmap of its own.
		/// </summary>
		/// <param name="cnt">The cell.</param>
		/// <param name="tile">if set to <c>true</c> the cell is tiled into a strip.</param>
		public bool DrawCell(BorderCell cnt, bool tile)
		{
			SpriteFrame src = this[cnt];
			// Out-of-range, missing or empty cells count as success, so that loading carries on.
			if (src.Image == null || src.Bounds.Width <= 0 || src.Bounds.Height <= 0)
				return true;

			Size bitmapSize = src.Bounds.Size;
			Size lastSize = bitmapSize;
			if (tile)
			{
				// For a horizontal strip, the width is fixed at 200 and the last copy may be
				// clipped. CopyBitmap stops once mainX reaches the bitmap width.
				int maxWidth = 200;
				if ((cnt & BorderCell.TileHorizontal) != 0)
					bitmapSize.Width = maxWidth;
				else if ((cnt & BorderCell.TileVertical) != 0)
					bitmapSize.Height = maxWidth + lastSize.Height - maxWidth % lastSize.Height;
				else
					return false;
			}

			Bitmap dstBitmap = new Bitmap(bitmapSize.Width, bitmapSize.Height);
			CopyBitmap(src.Image, src.Bounds, dstBitmap, (cnt & BorderCell.TileHorizontal) != 0);

			if (pieces == null)
			{
				pieces = new Bitmap[parts.Length];
				for (int i = 0; i < parts.Length; i++)
				{
					// Slots 15-22 hold the style cells, so they come from the style image in
					// 'last'. Every other slot uses 'main'. This must stay in step with the offset
					// used in ApplyStyle.
					if (i < 15 || i > 22)
						pieces[i] = main;
					else
						pieces[i] = last;
				}
			}

			int index = (int)cnt & 31;
			// The cell now sits at the origin of its own bitmap, so later lookups must read it
			// from 'pieces' rather than from the sheet image.
			parts[index] = new Rectangle(0, 0, bitmapSize.Width, bitmapSize.Height);
			pieces[index] = dstBitmap;
			return true;
		}
	}

	#endregion

	#region SpriteFrame

	internal struct SpriteFrame
	{
		internal Rectangle Bounds;
		internal Bitmap Image;

		public SpriteFrame(
			Rectangle areas,
			Bitmap image
			)
		{
			this.Bounds = areas;
			this.Image = image;
		}
	}

	#endregion

	#region BorderPainterBase

	internal abstract class BorderPainterBase : IBorderPainter
	{
		internal Color AppliedColor;
		internal ImageAttributes TintAttributes;
		internal Color BaseColor;
		internal IAdornment Adornment;
		internal IFrameAmbient FrameAmbient;
		private AdornmentBase _adornment;

		public abstract void Draw(IGraphicsEx gx, BorderCell uni, ref Rectangle rc);
		public abstract void DrawTiled(IGraphicsEx gx, BorderCell uni, ref Rectangle rc, int scale, bool mirrorH);
		public abstract Size GetCellSize(BorderCell cnt);
		public abstract void Paint(ref PaintInfo painstate, ref Rectangle rcBox);

		/// <summary>
		/// Initializes a new instance of the <see cref="BorderPainterBase"/> class.
		/// </summary>
		/// <param name="a">A.</param>
		public BorderPainterBase(AdornmentBase a)
		{
			_adornment = a;
		}

		/// <summary>
		/// Releases the tint attributes.
		/// </summary>
		public virtual void ReleaseAttributes()
		{
			if (TintAttributes != null)
			{
				TintAttributes.Dispose();
				TintAttributes = null;
			}
		}

		/// <summary>
		/// Sets the simple.
		/// </summary>
		/// <param name="bt">The bt.</param>
		public void SetSimpleBorder(SimpleBorderType bt)
		{
			Adornment = new SimpleBorder(bt);
		}

		/// <summary>
		/// Shrinks the box so that the tiled edges fit exactly.
		/// </summary>
		/// <param name="rc">The RC.</param>
		/// <param name="pnt">The PNT.</param>
		internal void AdjustRect(ref Rectangle rc, AdornmentBase pnt)
		{
			if (pnt._padding.Top > 0)
			{
				int t = rc.Width;
				Size szL = GetCellSize(BorderCell.TopLeft);
				t = t - szL.Width;
				Size szR = GetCellSize(BorderCell.TopRight);
				int guard = t - szR.Width;
				// The width is trimmed so that the space between the two top corners is a whole
				// number of tiles of the top padding size. Example: width 250, corners 20 and 20,
				// padding 30 gives 210 % 30 = 0, so nothing is trimmed, while width 260 loses 10.
				rc.Width -= guard % pnt._padding.Top;
			}
			if (pnt._padding.Left > 0)
			{
				int t = rc.Height;
				Size szT = GetCellSize(BorderCell.TopLeft);
				t = t - szT.Height;
				Size szB = GetCellSize(BorderCell.BottomLeft);
				int guard = t - szB.Height;
				// The height is trimmed in the same way between the left corners, using the left
				// padding.
				rc.Height -= guard % pnt._padding.Left;
			}
		}

		/// <summary>
		/// Shortens the specified box.
		/// </summary>
		/// <param name="box">The box.</param>
		/// <param name="anchor">The anchor.</param>
		internal Rectangle OffsetRect(ref Rectangle box, ref Rectangle anchor)
		{
			// Anchor supplies left and top insets as its position, and right and bottom insets as
			// its size.
			return new Rectangle(
				box.Left + anchor.Left, box.Top + anchor.Top,
				box.Width - anchor.Left - anchor.Width,
				box.Height - anchor.Top - anchor.Height
				);
		}

		internal Rectangle[] ComputeCells(BorderSegment[] toCompute, Rectangle clientRect)
		{
			if (toCompute == null)
				return null;
			int count = toCompute.Length;
			if (count == 0)
				return null;

			Rectangle[] areas = new Rectangle[count];
			for (int i = 0; i < count; i++)
			{
				// A segment that is not anchored left is measured from the right edge, and its X
				// value is used as its width.
				if ((toCompute[i].Flags & SegmentFlags.AnchorLeft) == 0)
				{
					areas[i].X = clientRect.Right - toCompute[i].Width - toCompute[i].X;
					areas[i].Width = toCompute[i].X;
				}
				else
				{
					areas[i].X = toCompute[i].X + clientRect.X;
					if ((toCompute[i].Flags & SegmentFlags.StretchHorizontal) == 0)
						areas[i].Width = toCompute[i].Width;
					else
						areas[i].Width = clientRect.Right - toCompute[i].Width - areas[i].X;
				}

				// A segment that is not anchored top is measured from the bottom edge in the same
				// way, with Y used as its height.
				if ((toCompute[i].Flags & SegmentFlags.AnchorTop) == 0)
				{
					areas[i].Y = clientRect.Bottom - toCompute[i].Height - toCompute[i].Y;
					areas[i].Height = toCompute[i].Y;
				}
				else
				{
					areas[i].Y = toCompute[i].Y + clientRect.Y;
					if ((toCompute[i].Flags & SegmentFlags.StretchVertical) == 0)
						areas[i].Height = toCompute[i].Height;
					else
						areas[i].Height = clientRect.Bottom - toCompute[i].Height - areas[i].Y;
				}
			}
			return areas;
		}

		/// <summary>
		/// Creates the attributes that tint an image with the color.
		/// </summary>
		/// <param name="col">The col.</param>
		/// <returns></returns>
		internal static ImageAttributes CreateTintAttributes(Color col)
		{
			ImageAttributes result = new ImageAttributes();
			ColorMatrix colorMatrix = new ColorMatrix();
			// Each channel is scaled by the colour's share of 255. White leaves the image
			// unchanged and black removes the colour.
			colorMatrix.Matrix00 = ((float)col.R) / 255;
			colorMatrix.Matrix11 = ((float)col.G) / 255;
			colorMatrix.Matrix22 = ((float)col.B) / 255;
			colorMatrix.Matrix33 = ((float)col.A) / 255;

			// Tile wrapping stops the edge pixels from smearing when a cell is stretched.
			result.SetWrapMode(System.Drawing.Drawing2D.WrapMode.Tile);
			result.SetColorMatrix(colorMatrix,
				ColorMatrixFlag.Default, ColorAdjustType.Bitmap);

			return result;
		}

		/// <summary>
		/// Renews the tint.
		/// </summary>
		/// <param name="pnt">The PNT.</param>
		/// <param name="newColor">The new color.</param>
		internal void UpdateTint(AdornmentBase pnt, Color newColor)
		{
			Color adjColor;
			// An external mask takes the colour passed in. Otherwise an explicit BaseColor wins
			// over the ambient element colour.
			if (pnt != null && (pnt.paintFlags & PainterFlags.MaskExternal) != 0)
				adjColor = newColor;
			else if (pnt == null || FrameAmbient == null || !BaseColor.IsEmpty)
				adjColor = BaseColor;
			else
				adjColor = ((IAmbientDisplay)FrameAmbient).GetElementColor(pnt._element);

			// The attributes are rebuilt only when the colour changes, and the old ones are
			// disposed so GDI+ handles are not leaked.
			if (adjColor != AppliedColor && TintAttributes != null)
			{
				TintAttributes.Dispose();
				TintAttributes = null;
			}
			if (TintAttributes == null)
			{
				AppliedColor = adjColor;
				TintAttributes = CreateTintAttributes(adjColor);
			}
		}

		public virtual bool TryGetInnerRect(ref Rectangle rc, bool adjust, AdornmentBase pnt)
		{
			if (adjust)
				AdjustRect(ref rc, pnt);
			// A zero frame width means there is no inner inset, and the rectangle is left
			// unoffset.
			if (pnt._frame.Width == 0)
				return false;
			rc = OffsetRect(ref rc, ref pnt._frame);
			return true;
		}

		public virtual Color BorderColor
		{
			get
			{
				if (FrameAmbient == null || !BaseColor.IsEmpty)
					return BaseColor;
				return ((IAmbientDisplay)FrameAmbient).GetElementColor(_adornment._element);
			}
			set
			{
				// Disposing the attributes here forces UpdateTint to rebuild them with the new
				// colour.
				BaseColor = value;
				if (TintAttributes != null)
					TintAttributes.Dispose();
				if (Adornment != null)
					Adornment.Color = value;
				TintAttributes = null;
			}
		}

		void IBorderPainter.DrawCorner(System.Drawing.Graphics gr, Point location, ContentAlignment alignment)
		{
			BorderCell resUsage = MapAlignment(alignment);
			Rectangle rectangle = new Rectangle(location, GetCellSize(resUsage));
			Draw(new GraphicsEx(gr), resUsage, ref rectangle);
		}

		void IBorderPainter.DrawMiddle(Graphics gr, Rectangle rc, ContentAlignment alignment)
		{
			// Top and bottom middles are mirrored horizontally. Side middles are not.
			bool mirrorH = alignment == ContentAlignment.TopCenter || alignment == ContentAlignment.BottomCenter;
			DrawTiled(new GraphicsEx(gr), MapAlignment(alignment), ref rc, 1, mirrorH);
		}

		Size IBorderPainter.GetSize(ContentAlignment alignment)
		{
			return GetCellSize(MapAlignment(alignment));
		}

		/// <summary>
		/// Maps the alignment.
		/// </summary>
		/// <param name="alignment">The alignment.</param>
		/// <returns></returns>
		private BorderCell MapAlignment(ContentAlignment alignment)
		{
			switch (alignment)
			{
				case ContentAlignment.TopLeft:
					return BorderCell.TopLeft;
				case ContentAlignment.TopCenter:
					return BorderCell.Top;
				case ContentAlignment.TopRight:
					return BorderCell.TopRight;
				case ContentAlignment.MiddleLeft:
					return BorderCell.Left;
				case ContentAlignment.MiddleRight:
					return BorderCell.Right;
				case ContentAlignment.BottomLeft:
					return BorderCell.BottomLeft;
				case ContentAlignment.BottomCenter:
					return BorderCell.Bottom;
				case ContentAlignment.BottomRight:
					return BorderCell.BottomRight;
				default:
					// Centre and unknown alignments map to the default cell, which has no matching
					// sheet entry.
					return default(BorderCell);
			}
		}

	}

	#endregion
}
