/*
 * Paints command items (toolbar buttons, list and menu rows, combo items and separators) from one
 * horizontal image strip cut into equal cells. Paint is the central path: it fills the list
 * gutter, draws a separator when the command is null, draws the hot, pushed or checked button
 * background, then an owner-drawn item or a strip cell, then text and a selector arrow, and
 * finally hands the area to RenderCommandArea. OnMeasureItem and OnDrawItem turn list events into
 * the same cell sizes and a Paint call. SetImage must run before any strip cell is painted,
 * because it stores the strip and cell size. Per-variant ImageAttributes and overlay bitmaps are
 * built on first use and cached until Dispose; brushes, pen and colors come from SyncSystem, which
 * the paint paths call while those are still unset.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Windows.Forms;

namespace DravoTec.WinForms.Internal
{
	public sealed partial class PaintXP: ICommandPaint, IUIPaint
	{
		/// <summary>
		/// Values double as indexes into imageAttrs, which caches one ImageAttributes object per
		/// variant.
		/// </summary>
		enum ImageVariant { Normal, Faded, Grayscale, Reserved }

		/// <summary>
		/// Width in screen pixels of the arrow strip kept at the right edge of commands that have a
		/// selector; it is not scaled.
		/// </summary>
		const int														SelectorBoxWidth = 11;

		/// <summary>
		/// Gaps and cells are scaled to screen pixels once; listGapImage is one cell plus 2, so if
		/// LogicalToScreen maps 22 to 33 the gutter is 35.
		/// </summary>
		public PaintXP()
		{
			gapImage = ScaleInfoBase.LogicalToScreen(2);
			gapSep = ScaleInfoBase.LogicalToScreen(4);
			cellWidth = cellHeight = ScaleInfoBase.LogicalToScreen(22);
			listGapImage = cellWidth + 2;
			imageAttrs = new ImageAttributes[3];
			cmdStyle = CommandPaintStyle.Fade;
			theme = RenderTheme.Professional;
		}

		// BEGIN Dispose
		public void	Dispose()
		{
			DisposeImages();
			if (checkBitmap != null)
			{
				checkBitmap.Dispose();
				checkBitmap = null;
			}
			Destroy();
		}
		/// <summary>
		/// Drops the cached faded overlay so it is rebuilt from the current strip on next use.
		/// </summary>
		void	DisposeImages()
		{
			if (normalImage != null)
			{
				normalImage.Dispose();
				normalImage = null;
			}
		}
		/// <summary>
		/// Walks the three imageAttrs slots created in the constructor, then the Classic brushes
		/// and border pen.
		/// </summary>
		void	Destroy()
		{
			int	i;
			for(i = 0; i < 3; ++i)
				if (imageAttrs[i] != null)
				{
					imageAttrs[i].Dispose();
					imageAttrs[i] = null;
				}
			if (brushCheckedOver != null)
				brushCheckedOver.Dispose();
			if (brushCheckedPushed != null)
				brushCheckedPushed.Dispose();
			if (brushChecked != null)
				brushChecked.Dispose();
			if (penBorder != null)
				penBorder.Dispose();
		}


		//BEGIN Properties
		Font ICommandPaint.Font
		{
			get { return cmdFont; }
			set { cmdFont = value; }
		}

		CommandPaintStyle ICommandPaint.Style
		{
			get { return cmdStyle; }
			set { cmdStyle = value; }
		}
		

		//BEGIN Utility
		void IUIPaint.PaintImage(IGraphicsEx gx, int img, HiliteFlags hilited, CommandStates state, ref Rectangle rect, ref CommandPaint cp)
		{
			int	gap, xSrc;
			Rectangle	rImage;
			ImageVariant	variant;
			bool On = (hilited & HiliteFlags.On) != 0,
				Pushed = (hilited & HiliteFlags.Pushed) != 0,
				Checked = (state & CommandStates.Checked) != 0,
				Disabled = (state & CommandStates.Disabled) != 0;
			if (On || Checked)
			{
				if (!systemSynced)
					SyncSystem(false, CommandStyles.None);
				DrawButton(gx, rect.X, rect.Y, rect.Width, rect.Height, On, Pushed, false);
			}
			else if ((hilited & HiliteFlags.Off) != 0)
			{
				rect.Width += 1;
				rect.Height += 1;
				cp.DrawBackground(gx, rect);
				rect.Width -= 1;
				rect.Height -= 1;
			}
			// An index of -1 paints only the background.
			if (img == -1)
				return;
			// A negative imageGap in the shared paint state selects the default gap; the extra 1
			// skips the button border.
			gap = cp.imageGap;
			if (gap < 0)
				gap = gapImage;
			rImage = new Rectangle(rect.X + gap + 1, rect.Y + gap + 1, wImage, hImage);
			// Cells sit side by side, so index 3 with 16-pixel images starts at source x 48.
			xSrc = img * wImage;
			if (Disabled)
				variant = ImageVariant.Grayscale;
			else
				variant = ImageVariant.Normal;
			PaintBitmap(gx, ref rImage, xSrc, variant);
			if ((state & CommandStates.Selector) != 0)
				DrawSelector(gx, rect.X, rect.Y, rect.Width, rect.Height, On, Disabled);
		}

		/// <summary>
		/// A negative gap selects gapImage, which is already in screen pixels; any other gap is
		/// scaled first.
		/// </summary>
		Size IUIPaint.CalcSize(int gapLogical)
		{
			int	gap;
			if (gapLogical < 0)
				gap = gapImage;
			else
				gap = ScaleInfoBase.LogicalToScreen(gapLogical);
			return CalcCellSize(gap);
		}
		/// <summary>
		/// Image size is scaled, then gap is added on both sides plus 2 for the border: a 16-pixel
		/// image with gap 2 at unit scale gives 22.
		/// </summary>
		Size CalcCellSize(int gap)
		{
			return new Size(ScaleInfoBase.LogicalToScreen(wImage) + 2 * gap + 2, ScaleInfoBase.LogicalToScreen(hImage) + 2 * gap + 2);
		}
		/// <summary>
		/// Recomputes cell and gutter sizes from the new strip with the default gap and discards
		/// the overlay built from the old strip.
		/// </summary>
		public void SetImage(Image img, int wImg, int hImg)
		{
			Size size;
			image = img;
			wImage = wImg;
			hImage = hImg;
			size = CalcCellSize(gapImage);
			cellWidth = size.Width;
			cellHeight = size.Height;
			listGapImage = cellWidth + 2;
			DisposeImages();
		}
		/// <summary>
		/// Centers the arrow sprite in the right-most SelectorBoxWidth pixels; when hot, a
		/// border-colored line sets it apart from the button.
		/// </summary>
		void DrawSelector(IGraphicsEx gx, int x, int y, int w, int h, bool hilited, bool disabled)
		{
			int xSelector = x + w - SelectorBoxWidth;
			DrawImage(gx, CheckSprite.Arrow, xSelector, y, SelectorBoxWidth, h, disabled);
			if (hilited)
				gx.DrawLine(penBorder, xSelector, y, xSelector, y + h);
		}
		/// <summary>
		/// In the Professional theme a light line one pixel down and right follows the dark line,
		/// giving an etched look.
		/// </summary>
		void DrawSeparator(IGraphicsEx g, int x1, int y1, int x2, int y2, ref CommandPaint cp)
		{
			g.DrawLine(cp.penSeparatorDark, x1, y1, x2, y2);
			if (theme == RenderTheme.Professional)
			{
				x1++;
				x2++;
				y1++;
				y2++;
				g.DrawLine(cp.penSeparatorLight, x1, y1, x2, y2);
			}
		}
		/// <summary>
		/// Draw order matters: gutter, background, image or owner draw, text, selector, then the
		/// command area, each layer painting over the one before.
		/// </summary>
		public void	Paint(ICommandCollection cmds, IGraphicsEx gx, ref Rectangle r, CommandPaintFlags flags, ICommand cmd, HiliteFlags hiliteFlags, ref CommandPaint cmdPaint, int nCmd, int nExtra)
		{
			bool	list, combo, comboEdit, disposeBrush;
			bool	isChecked, disabled, hilited, pushed, hasSelector, drawText;
			int	x, y, w, h, gutterWidth, pos;
			Brush	brush;
			Rectangle	rBack;
			CommandStyles	style;
			CommandStates	state;
			ISubCommandList	subCommands;
			x = r.X;
			y = r.Y;
			w = r.Width;
			h = r.Height;
			list = (flags & CommandPaintFlags.List) != 0;
			combo = (flags & CommandPaintFlags.Combo) != 0;
			comboEdit = (flags & CommandPaintFlags.ComboEdit) != 0;
			if (list)
			{
				// MenuFixes moves the row 4 pixels left and lets the gutter cover the whole
				// widened row plus one pixel.
				gutterWidth = listGapImage;
				if ((flags & CommandPaintFlags.MenuFixes) != 0)
				{
					x -= 4;
					w += 4;
					gutterWidth = w + 1;
				}
				disposeBrush = false;
				// Only the gradient brush made here is disposed; the shared and system brushes are
				// borrowed.
				if ((flags & CommandPaintFlags.MenuBar) == 0)
					brush = cmdPaint.brushBack;
				else if (theme != RenderTheme.Classic)
				{
					disposeBrush = true;
					brush = CreateBrush(false, x, y, gutterWidth, h, colorGutterBegin, colorGutterMiddle, colorGutterEnd);
				}
				else
					brush = SystemBrushes.Control;
				gx.FillRectangle(brush, x, y, gutterWidth, h);
				if (disposeBrush)
					brush.Dispose();
			}
			// A null command is a separator. Its pens are created once and kept in the caller's
			// CommandPaint for reuse.
			if (cmd == null)
			{
				if (cmdPaint.penSeparatorDark == null)
				{
					if (theme != RenderTheme.Classic)
					{
						cmdPaint.penSeparatorDark = new Pen(ProfessionalColors.SeparatorDark);
						cmdPaint.penSeparatorLight = new Pen(ProfessionalColors.SeparatorLight);
					}
					else
						cmdPaint.penSeparatorDark = new Pen(SystemColors.ControlDark);
				}
				if (list)
				{
					// In a list, the row right of the gutter is cleared, and a line at text indent
					// is drawn only for text rows.
					pos = x + listGapImage;
					gx.FillRectangle(cmdPaint.brushBack, new Rectangle(pos, y, w - pos + 1, h + 1));
					if ((flags & CommandPaintFlags.Text) != 0)
						gx.DrawLine(cmdPaint.penSeparatorDark, x + cmdPaint.xGapText, y, r.Right, y);
					return;
				}
				if ((flags & CommandPaintFlags.Horz) != 0)
				{
					// The line is centered in the gapSep band; a horizontal bar gets a vertical
					// line and vice versa.
					pos = x + gapSep / 2;
					DrawSeparator(gx, pos, y + 3, pos, y + cellHeight - 5, ref cmdPaint);
				}
				else
				{
					pos = y + gapSep / 2;
					DrawSeparator(gx, x, pos, x + cellWidth, pos, ref cmdPaint);
				}
				return;
			}
			// Non-combo items lose 2 pixels of height so the button border fits inside the row.
			if (!combo)
				h -= 2;
			style = cmd.Style;
			state = cmd.State;
			subCommands = cmd.SubCommands;
			// Flags can hide the check mark or force the disabled look regardless of the command's
			// own state.
			isChecked = (state & CommandStates.Checked) != 0 && (flags & CommandPaintFlags.NoCheck) == 0;
			disabled = (state & CommandStates.Disabled) != 0 || (flags & CommandPaintFlags.ForceDisabled) != 0;
			hilited = (hiliteFlags & HiliteFlags.On) != 0;
			pushed = (hiliteFlags & HiliteFlags.Pushed) != 0;
			hasSelector = (style & CommandStyles.Selector) != 0 && (flags & CommandPaintFlags.NoSelector) == 0;
			// Disabled items never look hot.
			if (disabled)
				hilited = false;
			if (hilited || isChecked)
			{
				// A null brushCheckedPushed means SyncSystem has not yet filled the theme brushes
				// and colors.
				if (brushCheckedPushed == null)
					SyncSystem(false, CommandStyles.None);
				// A checked list row gets a square button of side min(w, h) over the gutter, on
				// top of either the full hot button or a cleared text area.
				if (isChecked && list)
				{
					if (hilited)
						DrawButton(gx, x, y, w, h, true, false, combo);
					else
						gx.FillRectangle(cmdPaint.brushBack, x + listGapImage, y, w + 1 - listGapImage, h + 1);
					DrawButton(gx, x, y, Math.Min(w, h), h, hilited, false, combo);
				}
				else
				{
					cmdPaint.DrawBackground(gx, r);
					DrawButton(gx, x, y, w, h, hilited, pushed, combo);
				}
			}
			else if ((hiliteFlags & HiliteFlags.Off) != 0)
			{
				// One extra pixel of width covers the old border; list rows keep the gutter
				// untouched.
				rBack = new Rectangle(x, y, r.Width + 1, r.Height);
				if (list)
				{
					rBack.X += listGapImage;
					rBack.Width -= listGapImage;
				}
				cmdPaint.DrawBackground(gx, rBack);
			}
			drawText = (flags & CommandPaintFlags.Text) != 0;
			// TextOnly in either the paint style or the command style skips images and owner
			// drawing.
			if (((cmdPaint.cmdStyle | style) & CommandStyles.TextOnly) != 0)
				drawText = true;
			else
			{
				if ((style & CommandStyles.OwnerDraw) != 0 || (flags & CommandPaintFlags.ForceOwnerDraw) != 0)
				{
					// For ChildImage the id is the entry at the selected index; for a virtual list
					// in a combo edit it is the selected index itself unless NoListSel is set.
					int subId = nCmd;
					DrawItemCmdState itemState = DrawItemCmdState.Default;
					if (hilited)
						itemState |= DrawItemCmdState.Selected;
					if ((flags & CommandPaintFlags.Toolbar) != 0)
						itemState |= DrawItemCmdState.Toolbar;
					if ((style & CommandStyles.ChildImage) != 0)
						subId = subCommands[subCommands.SelectedIndex];
					else if ((style & CommandStyles.VirtualList) != 0 && comboEdit)
					{
						if ((flags & CommandPaintFlags.NoListSel) == 0)
							subId = subCommands.SelectedIndex;
						itemState |= DrawItemCmdState.ComboBoxEdit;
					}
					if (disabled)
						itemState |= DrawItemCmdState.Disabled;
					// The width is narrowed during owner drawing so the item stays out of the
					// selector strip, then restored.
					if (hasSelector)
						w -= SelectorBoxWidth;
					cmds.OnDrawItem(gx.Graphics, cmdPaint.fontText, cmd.ID, subId, x, y, w, h, itemState, nExtra);
					if (hasSelector)
						w += SelectorBoxWidth;
				}
				int imageIndex = cmd.ImageIndex;
				if ((flags & CommandPaintFlags.NoImage) != 0)
					imageIndex = -1;
				if (imageIndex != -1)
				{
					int xSrc = imageIndex * wImage;
					int xOffset, yOffset;
					// Combo images sit 1 (edit) or 3 pixels in with no vertical offset; other
					// images are inset by gap plus the border pixel.
					if (combo)
					{
						xOffset = comboEdit ? 1 : 3;
						yOffset = 0;
					}
					else
					{
						xOffset = gapImage + 1;
						yOffset = gapImage + 1;
					}
					Rectangle rImage = new Rectangle(x + xOffset, y + yOffset, wImage, hImage);
					PaintBitmap(gx, ref rImage, xSrc, disabled ? ImageVariant.Grayscale : ImageVariant.Normal);
				}
				else
				{
					// Without an image, a checked list row shows the check sprite in the first
					// cell, and non-owner-drawn items fall back to text.
					if (list && isChecked)
						DrawImage(gx, CheckSprite.Check, x, y, cellWidth, cellHeight, disabled);
					if ((style & CommandStyles.OwnerDraw) == 0)
						drawText = true;
				}
				if (hasSelector)
					DrawSelector(gx, x, y, w, h, hilited, disabled);
			}
			if (drawText)
			{
				string text = cmd.Text;
				// Text is grayed only when Disabled is set without Default.
				bool grayText = (state & (CommandStates.Disabled | CommandStates.Default)) == CommandStates.Disabled;
				if (list)
				{
					int xText;
					Font font;
					// The formats are static, so they are built once and shared by every instance.
					if (listFormat == null)
					{
						listFormat = new StringFormat();
						listFormat.LineAlignment = StringAlignment.Center;
						listFormat.HotkeyPrefix = HotkeyPrefix.Show;
					}
					// Combo text starts at a fixed 20 or 21 pixels, menu bar text at the shared
					// text gap, other list text after the gutter; IndentText adds 12.
					if (combo)
						xText = comboEdit ? 20 : 21;
					else if ((flags & CommandPaintFlags.MenuBar) != 0)
						xText = cmdPaint.xGapText;
					else
						xText = listGapImage;
					if ((flags & CommandPaintFlags.IndentText) != 0)
						xText += 12;
					font = cmdPaint.fontText;
					// Default items are drawn bold with a temporary font that is disposed after
					// drawing.
					if ((state & CommandStates.Default) != 0)
						font = new Font(font, FontStyle.Bold);
					gx.DrawString(text, font, grayText ? cmdPaint.brushTextDisabled : cmdPaint.brushText, x + xText, y + r.Height / 2, listFormat);
					if ((state & CommandStates.Default) != 0)
						font.Dispose();
				}
				else
				{
					if (horzFormat == null)
					{
						horzFormat = new StringFormat();
						horzFormat.LineAlignment = StringAlignment.Center;
						horzFormat.Alignment = StringAlignment.Center;
						horzFormat.HotkeyPrefix = HotkeyPrefix.Show;
						vertFormat = new StringFormat(horzFormat);
						vertFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
					}
					// Non-list text is centered in the full rectangle, rotated when the bar is not
					// horizontal.
					gx.DrawString(text, cmdPaint.fontText, grayText ? cmdPaint.brushTextDisabled : cmdPaint.brushText, (RectangleF)r, (flags & CommandPaintFlags.Horz) != 0 ? horzFormat : vertFormat);
					if (hasSelector)
						DrawSelector(gx, x, y, w, h, hilited, disabled);
				}
			}
			RenderCommandArea(cmds, gx, cmd, r, hasSelector);
		}

		/// <summary>
		/// Runs only for interactive collections; the rectangle handed to RenderToolBarCommand
		/// leaves out the selector strip.
		/// </summary>
		void	RenderCommandArea(ICommandCollection cmds, IGraphicsEx gx, ICommand cmd, Rectangle rect, bool hasSelector)
		{
			if (!cmds.Interactive)
				return;
			if (hasSelector)
				rect.Width -= SelectorBox;
			gx.RenderToolBarCommand(cmd.ID, (IUIObject)null, rect);
			gx.FillRectangle(Brushes.Transparent, rect);
			gx.CurrentObject = null;
		}
		/// <summary>
		/// Separators measure 3 logical pixels each way. Text rows are one pixel taller than a cell
		/// and as wide as the gutter (ListGapText plus 12 logical for menu bars) plus the measured
		/// text, truncated. Other items take the owner-drawn or cell size, less widthAdjust and 4.
		/// </summary>
		public void	OnMeasureItem(ICommandCollection cmds, MeasureItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nCmd)
		{
			Size size;
			e.fontValue = cmdFont != null ? cmdFont : commandUi.MenuFont;
			if (cmd == null)
			{
				e.ItemWidth = e.ItemHeight = ScaleInfoBase.LogicalToScreen(3);
				return;
			}
			if ((flags & CommandPaintFlags.Text) != 0)
			{
				e.ItemHeight = cellHeight + 1;
				if ((flags & CommandPaintFlags.MenuBar) != 0)
				{
					e.ItemWidth = ListGapText;
					e.ItemWidth += ScaleInfoBase.LogicalToScreen(12);
				}
				else
					e.ItemWidth = listGapImage;
				e.ItemWidth += (int)e.Graphics.MeasureString(cmd.Text, e.Font).Width;
				return;
			}
			if ((cmd.Style & CommandStyles.OwnerDraw) != 0)
			{
				cmds.OnMeasureItem(e);
				size = new Size(e.ItemWidth, e.ItemHeight);
			}
			else
				size = new Size(cellWidth, cellHeight);
			e.ItemWidth = size.Width - widthAdjust - 4;
			e.ItemHeight = size.Height;
		}
		/// <summary>
		/// Maps Selected to a hot paint and anything else to Off, then paints with the static
		/// sharedPaint, syncing it first when its background brush is unset. Non-combo widths lose
		/// one pixel because the button border reaches one pixel past the width.
		/// </summary>
		public void	OnDrawItem(ICommandCollection cmds, DrawItemCmdEventArgs e, CommandPaintFlags flags, ICommand cmd, int nCmd)
		{
			Rectangle	rect;
			HiliteFlags	hilite;
			rect = e.Bounds;
			if ((e.State & DrawItemCmdState.Selected) != 0)
				hilite = HiliteFlags.On;
			else
				hilite = HiliteFlags.Off;
			if ((flags & CommandPaintFlags.Combo) == 0)
				rect.Width -= 1;
			if (sharedPaint.brushBack == null)
				SyncSystem(true, CommandStyles.None);
			using (IGraphicsEx gx = new GraphicsEx(e.Graphics, false))
			{
				Paint(cmds, gx, ref rect, flags, cmd, hilite, ref sharedPaint, nCmd, 0);
			}
		}
		/// <summary>
		/// Gutter plus half an image: a 24-pixel gutter with 16-pixel images gives 32.
		/// </summary>
		public int ListGapText { get{
			return listGapImage + wImage / 2;
		} }
		/// <summary>Size of a command cell.</summary>
		public Size SizeFull { get { return new Size(cellWidth, cellHeight); } }
		/// <summary>Gap around command images.</summary>
		public Size SizeGap { get { return new Size(gapImage, gapImage); } }

		/// <summary>
		/// Screen-pixel band reserved for a separator between items.
		/// </summary>
		public int SeparatorGap { get { return gapSep; } }
		/// <summary>Width of the selector box.</summary>
		public int SelectorBox { get { return SelectorBoxWidth; } }

		/// <summary>
		/// Sprites are 7 by 6 pixels side by side, so the sprite value times 7 picks the column,
		/// centered in w by h: a 22 by 22 cell puts it at offsets 7 and 8. When disabled, the
		/// matrix's translation row adds the GrayText components to each pixel, using attributes
		/// made and disposed per call.
		/// </summary>
		void DrawImage(IGraphicsEx gx, CheckSprite checkImg, int x, int y, int w, int h, bool disabled)
		{
			if (checkBitmap == null)
				checkBitmap = new Bitmap(typeof(Chart), "Res.Check.png");
			if (disabled)
			{
				ImageAttributes attributes = new ImageAttributes();
				ColorMatrix matrix = new ColorMatrix();
				Color grayText = SystemColors.GrayText;
				matrix.Matrix40 = grayText.R / 255f;
				matrix.Matrix41 = grayText.G / 255f;
				matrix.Matrix42 = grayText.B / 255f;
				attributes.SetColorMatrix(matrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
				gx.DrawImage(checkBitmap, new Rectangle(x + (w - 7) / 2, y + (h - 6) / 2, 7, 6), 7 * (int)checkImg, 0, 7, 6, GraphicsUnit.Pixel, attributes);
				attributes.Dispose();
				return;
			}
			gx.DrawImage(checkBitmap, x + (w - 7) / 2, y + (h - 6) / 2, new Rectangle(7 * (int)checkImg, 0, 7, 6));
		}

		/// <summary>
		/// An empty middle color leaves a two-color gradient; otherwise stops sit at 0, 0.5 and 1.
		/// </summary>
		static Brush CreateBrush(bool vertical, int x, int y, int w, int h, Color clrStart, Color clrMid, Color clrEnd)
		{
			LinearGradientBrush lgb = new LinearGradientBrush(new Rectangle(x, y, w, h), clrStart, clrEnd, vertical ? LinearGradientMode.Vertical : LinearGradientMode.Horizontal);
			if (!clrMid.IsEmpty)
			{
				ColorBlend cbl = new ColorBlend(3);
				cbl.Colors = new Color[3] { clrStart, clrMid, clrEnd };
				cbl.Positions = new float[3] { 0.0f, 0.5f, 1.0f };
				lgb.InterpolationColors = cbl;
			}
			return lgb;
		}
		/// <summary>
		/// Classic uses the prebuilt brushes. Other themes take pushed colors over hot colors, or
		/// the checked color, as a vertical gradient, or a solid brush when the end color is empty;
		/// only those brushes are disposed. noBorder skips the outline for combos.
		/// </summary>
		void DrawButton(IGraphicsEx gx, int x, int y, int w, int h, bool hilited, bool pushed, bool noBorder)
		{
			Brush	brush;
			Color	Color_1 = Color.Empty, Color_2 = Color.Empty, Color_3 = Color.Empty;
			bool	itself;
			itself = false;
			if (theme == RenderTheme.Classic)
			{
				if (!hilited)
					brush = brushChecked;
				else if (!pushed)
					brush = brushCheckedOver;
				else
					brush = brushCheckedPushed;
			}
			else
			{
				if (pushed)
				{
					Color_1 = colorPushedBegin;
					Color_2 = colorPushedMiddle;
					Color_3 = colorPushedEnd;
				}
				else if (hilited)
				{
					Color_1 = colorHotBegin;
					Color_2 = colorHotMiddle;
					Color_3 = colorHotEnd;
				}
				else
					Color_1 = colorBtnChecked;
				itself = true;
				if (!Color_3.IsEmpty)
					brush = CreateBrush(true, x, y, w, h, Color_1, Color_2, Color_3);
				else
					brush = new SolidBrush(Color_1);
			}
			gx.FillRectangle(brush, x, y, w, h);
			if (!noBorder)
				gx.DrawRectangle(penBorder, x, y, w, h);
			if (itself)
				brush.Dispose();
		}
		/// <summary>
		/// Copies the full strip width and one cell height through the given attributes into a new
		/// bitmap.
		/// </summary>
		Bitmap CreateBitmap(Image sourceBitmap, ImageAttributes imageAttr)
		{
			int	w;
			Rectangle	ra;
			Bitmap	modifiedBitmap;
			Graphics	g;
			w = image.Size.Width;
			ra = new Rectangle(0, 0, w, hImage);
			modifiedBitmap = new Bitmap(w, hImage);
			g = Graphics.FromImage(modifiedBitmap);
			g.DrawImage(sourceBitmap, ra, 0, 0, w, hImage, GraphicsUnit.Pixel, imageAttr);
			g.Dispose();
			return modifiedBitmap;
		}
		/// <summary>
		/// Installs a one-entry remap table that replaces one exact color with another.
		/// </summary>
		static void AdjustColorKey(ImageAttributes imageAttr, Color desiredColorKey, Color newColorKey)
		{
			ColorMap[] map = new ColorMap[1];
			map[0] = new ColorMap();
			map[0].OldColor = desiredColorKey;
			map[0].NewColor = newColorKey;
			imageAttr.SetRemapTable(map);
		}
		/// <summary>
		/// Faded falls back to Normal unless the Fade style is set. The attributes for each variant
		/// are made once and cached; Normal gets no matrix. Grayscale weights red, green and blue
		/// 0.3, 0.59 and 0.11 and halves alpha, Faded keeps color at 0.75 alpha, and a matrix
		/// variant also ensures plain attributes in slot 0.
		/// </summary>
		void PaintBitmap(IGraphicsEx gx, ref Rectangle rDst, int xSrc, ImageVariant type)
		{
			ImageAttributes		imageAttr;
			ColorMatrix			matr;
			Rectangle			r;
			if (type == ImageVariant.Faded && (cmdStyle & CommandPaintStyle.Fade) == 0)
				type = ImageVariant.Normal;
			imageAttr = imageAttrs[(int)type];
			if (imageAttr == null)
			{
				matr = null;
				imageAttr = new ImageAttributes();
				switch (type)
				{
					case ImageVariant.Faded:
						matr = new ColorMatrix();
						matr.Matrix00 = 1f;
						matr.Matrix11 = 1f;
						matr.Matrix22 = 1f;
						matr.Matrix33 = 0.75f;
						matr.Matrix44 = 1f;
						break;
					case ImageVariant.Grayscale:
						matr = new ColorMatrix(new float[][]{
																 new float[]{0.3f, 0.3f, 0.3f, 0, 0},
																 new float[]{0.59f, 0.59f, 0.59f, 0, 0},
																 new float[]{0.11f, 0.11f, 0.11f, 0, 0},
																 new float[]{0, 0, 0, 1, 0, 0},
																 new float[]{0, 0, 0, 0, 1, 0},
																 new float[]{0, 0, 0, 0, 0, 1}});
						matr.Matrix33 = 0.5f;
						break;
				}
				if (matr != null)
				{
					imageAttr.SetColorMatrix(matr, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
					if (imageAttrs[0] == null)
						imageAttrs[0] = new ImageAttributes();
				}
				imageAttrs[(int)type] = imageAttr;
			}
			r = rDst;
			// The destination size is treated as logical and scaled here, while the source cell
			// stays in strip pixels.
			r.Width = ScaleInfoBase.LogicalToScreen(rDst.Width);
			r.Height = ScaleInfoBase.LogicalToScreen(rDst.Height);
			gx.DrawImage(image, r, xSrc, 0, wImage, hImage, GraphicsUnit.Pixel, imageAttr);
			if (type == ImageVariant.Faded)
			{
				// Load glyph image with transparency.
				if (normalImage == null)
				{
					ImageAttributes imageAttrNorm = new ImageAttributes();
					imageAttrNorm.SetColorKey(Color.Black, Color.FromArgb(255, 255, 248));
					normalImage = CreateBitmap(image, imageAttrNorm);
					imageAttrNorm.Dispose();
				}
				gx.DrawImage(normalImage, r, xSrc, 0, wImage, hImage, GraphicsUnit.Pixel, imageAttrs[0]);
			}
		}
		/// <summary>
		/// Blends toward white: fBrighter 255 keeps the color and 0 gives white; R 100 with 128
		/// gives 50 + 127 = 177.
		/// </summary>
		static Color Brighter(Color color, int fBrighter)
		{
			return Color.FromArgb(color.R * fBrighter / 255 + 255 - fBrighter, color.G * fBrighter / 255 + 255 - fBrighter, color.B * fBrighter / 255 + 255 - fBrighter);
		}
		static SolidBrush CreateBrightBrush(Color color, int fBrighter)
		{
			return new SolidBrush(PaintXP.Brighter(color, fBrighter));
		}
		/// <summary>
		/// Returns an opaque color with the same red, green and blue, dropping the alpha.
		/// </summary>
		static	Color DisabledColor(Color clrIcon)
		{
			int red, green, blue;
			red = clrIcon.R;
			green = clrIcon.G;
			blue = clrIcon.B;
			return Color.FromArgb(red, green, blue);
		}

		/// <summary>
		/// Screen-pixel gaps fixed at construction.
		/// </summary>
		readonly int		gapImage, gapSep;
		readonly	ImageAttributes[]			imageAttrs;
		readonly	RenderTheme				theme;
		/// <summary>
		/// Recomputed by SetImage from the strip's cell size.
		/// </summary>
		int					cellWidth, cellHeight,
							listGapImage;
		/// <summary>
		/// Size in strip pixels of one image cell; also the step between cells.
		/// </summary>
		int					wImage, hImage;
		Bitmap				normalImage;
		Image				image;
		internal Bitmap		checkBitmap;
		Font				cmdFont;
		CommandPaintStyle	cmdStyle;
		/// <summary>
		/// Used only by the Classic branch of DrawButton.
		/// </summary>
		Brush				brushCheckedOver, brushCheckedPushed, brushChecked;
		Color				colorBtnSelected,
							colorHotBegin, colorHotMiddle, colorHotEnd,
							colorPushedBegin, colorPushedMiddle, colorPushedEnd,
							colorGutterBegin, colorGutterMiddle, colorGutterEnd,
							colorBtnChecked;
		Pen					penBorder;
		/// <summary>
		/// Checked by PaintImage before drawing a button background.
		/// </summary>
		bool				systemSynced;

		/// <summary>
		/// Static formats and paint state are shared by every instance.
		/// </summary>
		static StringFormat				horzFormat;
		static StringFormat				vertFormat;
		static StringFormat				listFormat;
		static CommandPaint			sharedPaint;
		/// <summary>
		/// Subtracted from every non-text item width in OnMeasureItem.
		/// </summary>
		static int widthAdjust;
		internal static ICommandUI				commandUi;
	}
}
