/*
 * Paints a border from two sprite sheets per cell: a mask frame drawn through tint attributes,
 * then an optional overlay frame drawn untinted on top. BorderImageAdornment takes its sheets and
 * flags from a StockBorderAdornment when constructed. Draw and DrawTiled render one cell either
 * stretched or repeated, and Paint draws the four external corner mask frames. TryGetInnerRect and
 * GetCellSize shrink a rectangle by edge sizes taken from the corner frames. ElementAdornment
 * places a single element at an offset inside a host rectangle, where a negative width or height
 * means an inset from the far side.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Drawing.Printing;
using System.ComponentModel.Design;
using DravoTec.WinForms;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Adornments;
using System.Security.Permissions;

namespace DravoTec.WinForms.Adornments {
    /// <summary>
    /// Border painter that reads cell frames from a primary (overlay) sheet and a secondary (mask)
    /// sheet, both fixed at construction.
    /// </summary>
    internal sealed class BorderImageAdornment : BorderPainterBase {
        private StockBorderAdornment stockBorder;
        internal SpriteSheet primaryLayout;
        internal SpriteSheet secondaryLayout;
        /// <summary>
        /// Only the MaskScale and InternalRectObj bits are tested here: MaskScale in DrawTiled,
        /// InternalRectObj in the constructor.
        /// </summary>
        internal PainterFlags flags;

        public BorderImageAdornment(StockBorderAdornment other) : base (other) {
            this.stockBorder = other;
            this.primaryLayout = this.stockBorder.BorderSheet;
            this.secondaryLayout = this.stockBorder.MaskSheet;
            this.flags = this.stockBorder.painterFlags;

            // The stock border's simpleBorder is handed to the base painter only when
            // InternalRectObj is set.
            if ((this.flags & PainterFlags.InternalRectObj) != 0) {
                this.SetSimpleBorder(this.stockBorder.simpleBorder);
            }
        }

        #region BackPainter Members
        /// <summary>
        /// The mask is drawn first so the untinted overlay lands on top of the tinted background.
        /// </summary>
        public override void Draw(IGraphicsEx g, BorderCell cell, ref Rectangle rect) {
            SpriteFrame f = this.primaryLayout[cell];
            SpriteFrame s = this.secondaryLayout[cell];

            // paint tinted mask
            g.DrawImage(s.Image, rect, s.Bounds.X, s.Bounds.Y, s.Bounds.Width, s.Bounds.Height, GraphicsUnit.Pixel, this.TintAttributes);

            // A cell may have no overlay image in the primary sheet, in which case only the tinted
            // mask shows.
            if (f.Image != null) {
                g.DrawImage(f.Image, rect, f.Bounds.X, f.Bounds.Y, f.Bounds.Width, f.Bounds.Height, GraphicsUnit.Pixel, null);
            }
        }

        /// <summary>
        /// With tileMode 0 the cell is stretched once across rect; any other value repeats it along
        /// the axis chosen by horizontal.
        /// </summary>
        public override void DrawTiled(IGraphicsEx g, BorderCell cell, ref Rectangle rect, int tileMode, bool horizontal) {
            SpriteFrame f = this.primaryLayout[cell];
            SpriteFrame s = this.secondaryLayout[cell];
            Rectangle src = f.Bounds;
            Rectangle maskSrc = s.Bounds;
            Rectangle smallDst;
            int mx, my, mw, mh;
            int dx, dy, sw, sh;
            int x, y, end;
            bool tileMask;

            mx = maskSrc.X;
            my = maskSrc.Y;
            mw = maskSrc.Width;
            mh = maskSrc.Height;

            dx = src.X;
            dy = src.Y;
            sw = src.Width;
            sh = src.Height;

            tileMask = false;

            // The mask is tiled only when MaskScale is set and tiling is requested. Otherwise it
            // is stretched once, with one source pixel trimmed from each end along the run axis.
            // For example, a vertical mask frame at (0,0) of 6x20 is read from y 1 with height 18.
            if ((this.flags & PainterFlags.MaskScale) != 0 && tileMode != 0) {
                tileMask = true;
            } else if (!horizontal) {
                g.DrawImage(s.Image, rect, mx, my + 1, mw, mh - 2, GraphicsUnit.Pixel, this.TintAttributes);
            } else {
                g.DrawImage(s.Image, rect, mx + 1, my, mw - 2, mh, GraphicsUnit.Pixel, this.TintAttributes);
            }

            // Stretch mode draws the overlay with the same one-pixel trim and stops here.
            if (tileMode == 0) {
                if (f.Image == null) {
                    return;
                }

                if (!horizontal) {
                    g.DrawImage(f.Image, rect, dx, dy + 1, sw, sh - 2, GraphicsUnit.Pixel, null);
                } else {
                    g.DrawImage(f.Image, rect, dx + 1, dy, sw - 2, sh, GraphicsUnit.Pixel, null);
                }

                return;
            }

            // Tiles start at rect's top-left in a box sized to the primary frame. While the mask
            // is tiled, the step is the mask's width or height but the box keeps the primary size.
            x = rect.Left;
            y = rect.Top;
            smallDst = new Rectangle(x, y, src.Width, src.Height);

            if (horizontal) {
                if (tileMask) {
                    // end is the last position where a whole tile still fits. For rect 0..50 and
                    // mw 16, tiles go at 0, 16 and 32, and the loop stops at x 48.
                    end = rect.Right - mw;

                    while (x <= end) {
                        g.DrawImage(s.Image, smallDst, mx, my, mw, mh, GraphicsUnit.Pixel, this.TintAttributes);
                        smallDst.X += mw;
                        x += mw;
                    }

                    // The leftover strip is cropped from the start of the source, not scaled. In
                    // the example, 2 px at x 48 come from the frame's first 2 columns.
                    if (x < rect.Right) {
                        smallDst.Width = rect.Right - x;
                        g.DrawImage(s.Image, smallDst, mx, my, smallDst.Width, mh, GraphicsUnit.Pixel, this.TintAttributes);
                    }

                    // The position and box are reset so the overlay pass starts again from the
                    // left edge.
                    x = rect.Left;
                    smallDst = new Rectangle(x, y, src.Width, src.Height);
                }

                if (f.Image == null) {
                    return;
                }

                // The overlay uses the same full-tile-then-remainder scheme, stepping by its own
                // frame width.
                end = rect.Right - sw;

                while (x <= end) {
                    g.DrawImage(f.Image, smallDst, dx, dy, sw, sh, GraphicsUnit.Pixel, null);
                    smallDst.X += sw;
                    x += sw;
                }

                if (x < rect.Right) {
                    smallDst.Width = rect.Right - x;
                    g.DrawImage(f.Image, smallDst, dx, dy, smallDst.Width, sh, GraphicsUnit.Pixel, null);
                }
            } else {
                // Vertical runs mirror the horizontal case, stepping down by frame height and
                // cropping the last partial tile to the rows left.
                if (tileMask) {
                    end = rect.Bottom - mh;

                    while (y <= end) {
                        g.DrawImage(s.Image, smallDst, mx, my, mw, mh, GraphicsUnit.Pixel, this.TintAttributes);
                        smallDst.Y += mh;
                        y += mh;
                    }

                    if (y < rect.Bottom) {
                        smallDst.Height = rect.Bottom - y;
                        g.DrawImage(s.Image, smallDst, mx, my, mw, smallDst.Height, GraphicsUnit.Pixel, this.TintAttributes);
                    }

                    y = rect.Top;
                    smallDst = new Rectangle(x, y, src.Width, src.Height);
                }

                if (f.Image == null) {
                    return;
                }

                end = rect.Bottom - sh;

                while (y <= end) {
                    g.DrawImage(f.Image, smallDst, src.X, src.Y, src.Width, src.Height, GraphicsUnit.Pixel, null);
                    smallDst.Y += sh;
                    y += sh;
                }

                if (y < rect.Bottom) {
                    smallDst.Height = rect.Bottom - y;
                    g.DrawImage(f.Image, smallDst, src.X, src.Y, sw, smallDst.Height, GraphicsUnit.Pixel, null);
                }
            }
        }

        /// <summary>
        /// pt is the corner of the frame nearest the border edge. For cells with the Right or
        /// Bottom bit, the frame is pulled back by its size so its far edge sits on pt. With
        /// rect.Right 200 and a 12 px wide frame, it covers x 188..200. Only the mask sheet is used
        /// here.
        /// </summary>
        private void PaintCorner(IGraphicsEx g, BorderCell cell, Point pt, ImageAttributes imgAttrib) {
            SpriteFrame frame = this.secondaryLayout[cell];
            Rectangle source = frame.Bounds;

            if ((cell & BorderCell.Right) != 0) {
                pt.X -= source.Width;
            }

            if ((cell & BorderCell.Bottom) != 0) {
                pt.Y -= source.Height;
            }

            Rectangle rect = new Rectangle(pt, source.Size);
            g.DrawImage(frame.Image, rect, source.X, source.Y, source.Width, source.Height, GraphicsUnit.Pixel, imgAttrib);
        }

        /// <summary>
        /// One tint built from clrExternal serves all four corners and is disposed after the last
        /// draw. Left and top anchors use 0 rather than rect.X or rect.Y.
        /// </summary>
        public override void Paint(ref PaintInfo pin, ref Rectangle rect) {
            ImageAttributes imgAttrib = BorderPainterBase.CreateTintAttributes(pin.adornmentInfo.clrExternal);
            IGraphicsEx gx = pin.gx;

            this.PaintCorner(gx, BorderCell.ExternalTopLeft, new Point(0, 0), imgAttrib);
            this.PaintCorner(gx, BorderCell.ExternalTopRight, new Point(rect.Right, 0), imgAttrib);
            this.PaintCorner(gx, BorderCell.ExternalBottomLeft, new Point(0, rect.Bottom), imgAttrib);
            this.PaintCorner(gx, BorderCell.ExternalBottomRight, new Point(rect.Right, rect.Bottom), imgAttrib);

            imgAttrib.Dispose();
        }

        /// <summary>
        /// A true result from the base wins unchanged. Otherwise the edge sizes are cut from each
        /// side. Example: rect (0,0,100,80) with top 10, bottom 8, left 6, right 6 becomes
        /// (6,10,88,62). Nothing stops the size going negative.
        /// </summary>
        public override bool TryGetInnerRect(ref Rectangle rect, bool ignoreStyle, AdornmentBase adornment) {
            if (base.TryGetInnerRect (ref rect, ignoreStyle, adornment)) {
                return true;
            }

            Size topSize , bottomSize , leftSize, rightSize;

            topSize = this.GetCellSize (BorderCell.Top);
            bottomSize = this.GetCellSize (BorderCell.Bottom);
            leftSize = this.GetCellSize (BorderCell.Left);
            rightSize = this.GetCellSize (BorderCell.Right);

            rect.Y += topSize.Height;
            rect.Height -= topSize.Height + bottomSize.Height;

            rect.X += leftSize.Width;
            rect.Width -= leftSize.Width + rightSize.Width;

            return true;
        }

        /// <summary>
        /// The primary sheet supplies sizes unless it is empty, in which case the mask sheet is
        /// used.
        /// </summary>
        public override Size GetCellSize(BorderCell cell) {
            SpriteSheet bp;

            if (this.primaryLayout.IsEmpty) {
                bp = this.secondaryLayout;
            } else {
                bp = this.primaryLayout;
            }

            // Any non-zero cell other than an edge or the middle returns its own frame size at this
            // point, using the mask frame when the chosen sheet has no image for it.
            if (cell != 0 && cell != BorderCell.Top && cell != BorderCell.Bottom && cell != BorderCell.Left
                && cell != BorderCell.Right && cell != BorderCell.Middle) {
                // For single cells such as corners, the mask frame's size stands in when the
                // chosen sheet has no image for that cell.
                if (bp[cell].Image == null) {
                    return this.secondaryLayout[cell].Bounds.Size;
                }

                return bp[cell].Bounds.Size;
            }

            BorderCell corner1, corner2;

            // An edge's size is the per-dimension maximum of its two neighbouring corners. For
            // Left, with TopLeft 6x10 and BottomLeft 8x9, the result is 8x10.
            if (cell == BorderCell.Bottom || cell == BorderCell.Left || cell == BorderCell.Right) {
                if (cell == BorderCell.Bottom) {
                    corner1 = BorderCell.BottomLeft;
                    corner2 = BorderCell.BottomRight;
                } else if (cell == BorderCell.Left) {
                    corner1 = BorderCell.TopLeft;
                    corner2 = BorderCell.BottomLeft;
                } else if (cell == BorderCell.Right) {
                    corner1 = BorderCell.TopRight;
                    corner2 = BorderCell.BottomRight;
                } else {
                    return new Size (0, 0);
                }
            } else {
                // A cell value of 0 reaches this branch and returns an empty size.
                if (cell == BorderCell.Top) {
                    corner1 = BorderCell.TopLeft;
                    corner2 = BorderCell.TopRight;
                } else if (cell == BorderCell.Middle) {
                    corner1 = BorderCell.MiddleLeft;
                    corner2 = BorderCell.MiddleRight;
                } else {
                    return new Size (0, 0);
                }
            }

            Size size1 = bp[corner1].Bounds.Size;
            Size size2 = bp[corner2].Bounds.Size;
            return new Size(Math.Max(size1.Width, size2.Width), Math.Max(size1.Height, size2.Height));
        }
        #endregion
    }

    /// <summary>
    /// One adornment element plus the placement rectangle read from the same resource source.
    /// </summary>
    internal sealed class ElementAdornment {
        internal Rectangle bounds;
        internal AdornmentElement element;

        public ElementAdornment (IResourceSource pe) {
            this.element = (AdornmentElement)pe.GetValue();
            this.bounds = AdornmentBase.GetRect (pe);
        }

        /// <summary>
        /// The host is called with a null graphics object and an all-zero rectangle; the outcome
        /// rests entirely on the host.
        /// </summary>
        public void RenderToHost (IAdornmentHost host) {
             Rectangle rect = new Rectangle (0, 0, 0, 0);
             host.DrawElement ((IGraphicsEx)null, this.element, ref rect);
        }

        /// <summary>
        /// The offset is added to rect's origin. A non-negative size in bounds replaces rect's
        /// size, while a negative one shrinks it. Example: rect (0,0,100,40) with bounds
        /// (4,4,-8,20) gives (4,4,92,20). The caller's rect is left untouched because a copy is
        /// adjusted.
        /// </summary>
        public void RenderWithin (IAdornmentHost host, IGraphicsEx gx, ref Rectangle rect) {
            Rectangle rectCopy;

            rectCopy = rect;
            rectCopy.X += this.bounds.X;
            rectCopy.Y += this.bounds.Y;

            if (this.bounds.Width >= 0) {
                rectCopy.Width = this.bounds.Width;
            } else {
                rectCopy.Width += this.bounds.Width;
            }

            if (this.bounds.Height >= 0) {
                rectCopy.Height = this.bounds.Height;
            } else {
                rectCopy.Height += this.bounds.Height;
            }

            // host.DrawElement() will perform the check
            host.DrawElement (gx, this.element, ref rectCopy);
        }
    }
}
