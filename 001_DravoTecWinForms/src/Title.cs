/*
 * Represents one chart title: its text, colors, font, alignment, indentation, separation and dock
 * side. Layout and drawing work as a pair. LayoutTitle and GetTitleHeight measure the title so the
 * host can reserve room for it. DrawTitle then takes its rectangle from a given rect or from the
 * dock area array and paints the background and text. The non-detecting draw pass records
 * titleBounds, and in-place editing later reads it to place a TextBox over the title, so a title
 * should be drawn before BeginEdit. Both ambients are supplied through SetAmbient and hold the
 * shared state: colors, fonts, unit conversion, focus and repainting.
 */
using System;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;
namespace DravoTec.WinForms
{
	[DefaultProperty("Text")]
	public class Title : MarshalByRefObject, IRequiresAmbient, IRequiresFrameAmbient, IPersistable, IUIObject, IRequiresIndex, IDisposable
	{
		/// <summary>
		/// Default gap added to the measured height in MeasureTitle, after conversion to physical
		/// units; it is also the persistence default for Separation.
		/// </summary>
		private const int DefaultSeparation = 2;

		private const int DefaultIndentation = 0;

		/// <summary>
		/// Set only by IRequiresAmbient.SetAmbient and cleared by the frame-only SetAmbient; while
		/// it is null, BeginEdit does nothing and GetCommandMenu returns -1.
		/// </summary>
		private IAmbient ambient;

		/// <summary>
		/// Supplies ambient colors and fonts, unit conversion, margin updates and repaints; every
		/// use is null-checked or goes through the AmbientColor/AmbientFont getters.
		/// </summary>
		private IFrameAmbient frameAmbient;

		private IUIObject owner;

		private string text;

		/// <summary>
		/// Follows the ambient Title element color until a value is set; ShouldSerializeTextColor
		/// reports whether it still does.
		/// </summary>
		private AmbientColor textColor = new AmbientColor(ElementColor.Title);

		private AmbientColor backColor = new AmbientColor(ElementColor.TitleBack);

		private StringAlignment alignment = StringAlignment.Center;

		/// <summary>
		/// Baseline that persistence and ShouldSerializeAlignment compare against; owners can
		/// change it through AlignmentDefault.
		/// </summary>
		private StringAlignment alignmentDefault = StringAlignment.Center;

		private StringAlignment lineAlignment = StringAlignment.Center;

		private StringAlignment lineAlignmentDefault = StringAlignment.Center;

		private DockArea dock = DockArea.Top;

		private AmbientFont font;

		/// <summary>
		/// Bit set checked for PlotAreaOnly, RichText, Hidden, Floating and FixedDock.
		/// </summary>
		private TitleFlags flags = TitleFlags.PlotAreaOnly;

		private int separation = DefaultSeparation;

		private int indentation = DefaultIndentation;

		private Link link;

		/// <summary>
		/// Filled in only by a non-detecting DrawTitle; ShowEditBox sizes the editor from it, so it
		/// stays empty until the title has been painted.
		/// </summary>
		private Rectangle titleBounds;

		/// <summary>
		/// Stays -1 until SetIndex runs; it is used in the select command string when there is no
		/// owner.
		/// </summary>
		private int index = -1;

		/// <summary>
		/// The delegates are kept in fields so OnEditLostFocus can unsubscribe the same instances.
		/// </summary>
		private EventHandler lostFocusHandler;

		private KeyEventHandler keyDownHandler;

		/// <summary>
		/// Set when editing starts from placeholder text or when the user changes the text; it
		/// makes the end of the edit call AfterUserChange exactly once.
		/// </summary>
		private bool editingDefaultText;

		public Title()
		{
			font = new AmbientFont();
		}

		public Title(string text) : this()
		{
			this.text = text;
		}

		/// <summary>Whether the title spans only the plot area (not the whole chart).</summary>
		public bool PlotAreaOnly
		{
			get { return (flags & TitleFlags.PlotAreaOnly) != 0; }
			// Flips only the PlotAreaOnly bit and repaints; the margin is not recomputed.
			set { flags = value ? flags | TitleFlags.PlotAreaOnly : flags & ~TitleFlags.PlotAreaOnly; Repaint(); }
		}

		void IDisposable.Dispose()
		{
			font.Dispose();
		}

		void IRequiresAmbient.SetAmbient(IAmbient value)
		{
			ambient = value;
			// The value must also implement IFrameAmbient, or the cast throws; an existing link is
			// re-initialized with the value as its ILinkHost.
			frameAmbient = (IFrameAmbient)value;
			if (link != null)
			{
				link.Init(this, (ILinkHost)value);
			}
			UpdateMargin();
		}

		void IRequiresFrameAmbient.SetAmbient(IFrameAmbient value)
		{
			// A frame-only host clears the full ambient, which turns off editing and the command
			// menu.
			ambient = null;
			frameAmbient = value;
			UpdateMargin();
		}

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			FileContents contents = (FileContents)persist.FileContents;
			if ((contents & FileContents.General) != 0)
			{
				dock = (DockArea)persist.Serialize("Dock", (Enum)dock, (Enum)DefaultDock);
				alignment = (StringAlignment)persist.Serialize("Alignment", (Enum)alignment, (Enum)alignmentDefault);
				lineAlignment = (StringAlignment)persist.Serialize("LineAlignment", (Enum)lineAlignment, (Enum)lineAlignmentDefault);
				link = Link.Deserialize(persist, link);
				// Bit 2 of persist.Flags picks the format. When it is clear, the flags are stored
				// as one "Flags" enum; when it is set, they are stored as separate PlotAreaOnly
				// and RichText style attributes with masks 1 and 16.
				if (((int)persist.Flags & 2) == 0)
				{
					flags = (TitleFlags)persist.Serialize("Flags", (Enum)flags, (Enum)TitleFlags.PlotAreaOnly);
				}
				else
				{
					flags = (TitleFlags)(int)ChartUtil.UpdateStyleAttribute(persist, "PlotAreaOnly", (uint)flags, 1u, true, true);
					flags = (TitleFlags)(int)ChartUtil.UpdateStyleAttribute(persist, "RichText", (uint)flags, 16u, false, true);
				}
				persist.Serialize("Indentation", ref indentation, DefaultIndentation);
				persist.Serialize("Separation", ref separation, DefaultSeparation);
			}
			// The text is persisted when either the Text section or the TitlesText section is
			// requested.
			if ((contents & (FileContents.Text | FileContents.TitlesText)) != 0)
			{
				persist.Serialize("Text", ref text);
			}
			if ((contents & FileContents.ColorsAndStyles) != 0)
			{
				textColor.Serialize("TextColor", persist);
				backColor.Serialize("BackColor", persist);
			}
			if ((contents & FileContents.Fonts) != 0)
			{
				font.Serialize("Font", persist);
			}
		}

		void IRequiresIndex.SetIndex(int value)
		{
			index = value;
		}

		HitType IHitTestElement.HitType
		{
			get { return HitType.Title; }
		}

		object IHitTestElement.ContextData
		{
			get { return null; }
		}

		int IUIObject.GetCommandMenu()
		{
			if (ambient != null)
			{
				// Edit Title is offered only for plain text, because rich text cannot be edited in
				// the plain TextBox.
				ambient.GetCommand(CommandId.EditTitle).Enabled = !RichText;
				return 36;
			}
			return -1;
		}

		void IUIObject.OnCommandEvent(object sender, CommandsEventArgs args, ref bool handled)
		{
			// EditTitle starts the in-place edit with handled set to false; Font opens the font
			// editor; TextColor applies palette entry nID2 and keeps the current alpha. Any other
			// command sets bContinue so it passes on.
			CommandId commandId = (CommandId)args.nID;
			if (commandId != CommandId.EditTitle)
			{
				if (commandId != CommandId.Font)
				{
					if (commandId != CommandId.TextColor)
					{
						args.bContinue = true;
						return;
					}
					Color currentColor = TextColor;
					// Example: if the current color has alpha 128, the chosen palette color is
					// applied with alpha 128.
					TextColor = ChartUtil.ApplyAlpha(currentColor.A, ambient.GetPaletteColor(args.nID2));
					return;
				}
				Font = ChartUtil.EditFont(Font, ref handled);
				return;
			}
			handled = false;
			BeginEdit();
		}

		string IUIObject.GetString(UIString kind)
		{
			switch (kind)
			{
			case UIString.Text:
				if (!RichText)
				{
					return text;
				}
				// Rich text is reduced to plain text for UI display.
				return DrawText.RichTextToPlainText(text);
			case UIString.SelectCommand:
				// With an owner the result is "t,0," followed by the owner's select command;
				// without one it is "T," plus the index, so index 2 gives "T,2".
				if (owner != null)
				{
					return string.Format(CultureInfo.InvariantCulture, "{0},0,{1}", new object[2]
					{
						't',
						owner.GetString(UIString.SelectCommand)
					});
				}
				return string.Format(CultureInfo.InvariantCulture, "{0},{1}", new object[2]
				{
					'T',
					index
				});
			default:
				return null;
			}
		}

		object IUIObject.GetValue(UIValue kind)
		{
			switch (kind)
			{
			case UIValue.EditCollection:
				return link;
			case UIValue.Color:
			case UIValue.TitleColor:
				return TextColor;
			default:
				return null;
			}
		}

		bool IUIObject.MouseTrack(int x, int y)
		{
			return false;
		}

		private void OnEditKeyDown(object sender, KeyEventArgs e)
		{
			TextBox textBox = (TextBox)sender;
			// Both Enter and Escape move focus back to the chart, which fires LostFocus and
			// commits the edit. Escape first restores the current text, so that commit changes
			// nothing.
			if (e.KeyCode != Keys.Return)
			{
				if (e.KeyCode != Keys.Escape)
				{
					return;
				}
				textBox.Text = Text;
			}
			ambient.SetFocus();
		}

		private void OnEditLostFocus(object sender, EventArgs e)
		{
			TextBox textBox = (TextBox)sender;
			string newText = textBox.Text;
			// A real change marks the edit for AfterUserChange.
			if (!editingDefaultText && newText != Text)
			{
				editingDefaultText = true;
			}
			// An empty entry is stored as null, so ToString shows "<empty>" and MeasureTitle
			// reserves no space.
			Text = (newText.Length == 0) ? null : newText;
			try
			{
				// SecurityException is swallowed here and in the other try blocks, so a denied
				// permission only skips that step.
				textBox.LostFocus -= lostFocusHandler;
				textBox.KeyDown -= keyDownHandler;
			}
			catch (System.Security.SecurityException)
			{
			}
			ambient.SetFocus();
			try
			{
				textBox.Hide();
				textBox.Parent.Controls.Remove(textBox);
			}
			catch (System.Security.SecurityException)
			{
			}
			if (editingDefaultText)
			{
				ambient.AfterUserChange();
				editingDefaultText = false;
			}
		}

		internal void BeginEdit()
		{
			// Editing needs the full ambient, whose window is cast to Control to act as the edit
			// box parent.
			if (ambient == null)
			{
				return;
			}
			Control control = (Control)((IContainerX)ambient).Window;
			if (string.IsNullOrEmpty(text))
			{
				// Empty text is replaced with the placeholder from the string table and marked as
				// a change, so accepting the placeholder still notifies the host. Update runs any
				// pending paint before the box is placed.
				Text = ambient.GetStringFromTable("Title");
				editingDefaultText = true;
				control.Update();
			}
			ShowEditBox(control);
		}

		private void ShowEditBox(Control parent)
		{
			bool isVertical = IsVertical;
			TextBox textBox = new TextBox();
			textBox.Text = text;
			textBox.BorderStyle = BorderStyle.FixedSingle;
			textBox.ForeColor = TextColor;
			Color background = BackColor;
			try
			{
				// An opaque back color is used as it is; a translucent one is replaced by the
				// ambient Background element color.
				textBox.BackColor = ((background.A == 255) ? background : ((IAmbientDisplay)frameAmbient).GetElementColor(ElementColor.Background));
			}
			catch (System.Security.SecurityException)
			{
			}
			// Far alignment gives right-to-left input, so the caret starts at the aligned edge.
			textBox.RightToLeft = (alignment == StringAlignment.Far) ? RightToLeft.Yes : RightToLeft.Inherit;
			if (isVertical)
			{
				// For vertical docks, the box takes the bounds with width and height swapped, is
				// centered vertically, and starts at Right minus Height, or at X for Left docks.
				// Example: Right-dock bounds X=0, Y=100, W=20, H=200 give Left=-180, Top=200, Size
				// 200x20.
				int left = titleBounds.Right - titleBounds.Height;
				if (dock == DockArea.Left)
				{
					left = titleBounds.X;
				}
				textBox.Left = left;
				textBox.Top = (titleBounds.Y + titleBounds.Bottom) / 2;
				textBox.Size = new Size(titleBounds.Height, titleBounds.Width);
			}
			else
			{
				textBox.Left = titleBounds.X;
				textBox.Top = titleBounds.Y;
				textBox.Size = new Size(titleBounds.Width, titleBounds.Height);
			}
			textBox.Font = Font;
			textBox.Parent = parent;
			textBox.Show();
			lostFocusHandler = new EventHandler(OnEditLostFocus);
			keyDownHandler = new KeyEventHandler(OnEditKeyDown);
			try
			{
				textBox.Focus();
				textBox.SelectAll();
				textBox.LostFocus += lostFocusHandler;
				textBox.KeyDown += keyDownHandler;
			}
			catch (System.Security.SecurityException)
			{
			}
		}

		internal IUIObject Owner
		{
			get
			{
				return owner;
			}
			set
			{
				owner = value;
			}
		}

		internal void DrawTitle(MarkHitDetector detector, Rectangle[] areas, ref Rectangle rect, bool drawFloating, HighlightState state)
		{
			// In the floating pass only Hidden titles are skipped; in the normal pass Floating
			// titles are skipped too.
			TitleFlags skipFlags = drawFloating ? TitleFlags.Hidden : (TitleFlags.Hidden | TitleFlags.Floating);
			DravoTec.WinForms.Internal.IGraphicsEx gx = detector.m_gx;
			if ((flags & skipFlags) != 0)
			{
				return;
			}
			// Measured with transpose, so for vertical docks size.Width is the title's thickness.
			Size size = MeasureTitle(gx, true);
			int dockIndex = (int)dock;
			bool isVertical = IsVertical;
			Rectangle titleRect;
			// A non-empty rect, or no area array, centers the title across rect. Otherwise a strip
			// is cut from areas[dock]. Example: rect X 0..100 and a vertical title 20 wide give
			// X=40.
			if (!rect.IsEmpty || areas == null)
			{
				if (isVertical)
				{
					titleRect = new Rectangle((rect.Left + rect.Right - size.Width) / 2, rect.Y, size.Width, rect.Height);
				}
				else
				{
					titleRect = new Rectangle(rect.X, (rect.Top + rect.Bottom - size.Height) / 2, rect.Width, size.Height);
				}
			}
			else
			{
				// The dock area's origin moves past the strip and the area shrinks by its
				// thickness. Example: Top area Y=0, H=300 and height 30 give a title at Y=0, H=30
				// and leave the area at Y=30, H=270, so the next title stacks after it.
				titleRect = areas[dockIndex];
				switch (dock)
				{
				case DockArea.Left:
				case DockArea.Right:
					areas[dockIndex].X += size.Width;
					areas[dockIndex].Width -= size.Width;
					titleRect.Width = size.Width;
					break;
				case DockArea.Top:
				case DockArea.Bottom:
					areas[dockIndex].Y += size.Height;
					areas[dockIndex].Height -= size.Height;
					titleRect.Height = size.Height;
					break;
				}
				// Unless PlotAreaOnly is set, the title spans the extent of areas[4] along its
				// long side.
				if ((flags & TitleFlags.PlotAreaOnly) == 0)
				{
					if (isVertical)
					{
						titleRect.Y = areas[4].Top;
						titleRect.Height = areas[4].Height;
					}
					else
					{
						titleRect.X = areas[4].Left;
						titleRect.Width = areas[4].Width;
					}
				}
			}
			gx.CurrentObject = this;
			// The hit-detection pass fills the rectangle with the detector brush and leaves
			// titleBounds unchanged.
			if (detector.m_bDetecting)
			{
				detector.m_gx.FillRectangle(detector.m_brushFill, titleRect);
			}
			else
			{
				Color color = TextColor;
				Color fillColor = BackColor;
				if (state == HighlightState.Dimmed)
				{
					fillColor = detector.DimmedColor(fillColor);
					color = detector.DimmedColor(color);
				}
				// Monochrome style: a filled title becomes white text on black, and a transparent
				// one gets black text.
				if (detector.IsStyle(ChartStyles.Monochrome))
				{
					if (fillColor != Color.Transparent)
					{
						fillColor = Color.Black;
						color = Color.White;
					}
					else
					{
						color = Color.Black;
					}
				}
				if (fillColor != Color.Transparent)
				{
					SolidBrush solidBrush = new SolidBrush(fillColor);
					gx.FillRectangle(solidBrush, titleRect);
					solidBrush.Dispose();
				}
				titleBounds = titleRect;
				DrawTitleText(detector, titleRect, isVertical, color);
			}
			gx.CurrentObject = null;
		}

		private void DrawTitleText(MarkHitDetector detector, Rectangle rect, bool isVertical, Color color)
		{
			if (string.IsNullOrEmpty(text))
			{
				return;
			}
			// Indentation is converted to physical units through the detector's scale info if
			// present, otherwise through the frame ambient, otherwise used raw. Near alignment
			// shifts the start and shrinks the rect; Far alignment only shrinks it.
			int indent = indentation;
			if (detector.m_scaleInfo != null)
			{
				indent = detector.m_scaleInfo.LogicalToPhysical(indent);
			}
			else if (frameAmbient != null)
			{
				indent = ((IAmbientDisplay)frameAmbient).LogicalToPhysical(indent);
			}
			if (isVertical)
			{
				if (alignment == StringAlignment.Near)
				{
					rect.Y += indent;
					rect.Height -= indent;
				}
				else if (alignment == StringAlignment.Far)
				{
					rect.Height -= indent;
				}
				// For vertical titles the indent is applied along the height, then the rectangle
				// is passed to ChartUtil.RotateRectangle before drawing.
				ChartUtil.RotateRectangle(ref rect);
			}
			else if (alignment == StringAlignment.Near)
			{
				rect.X += indent;
				rect.Width -= indent;
			}
			else if (alignment == StringAlignment.Far)
			{
				rect.Width -= indent;
			}
			// Left docks draw with rotation 900 and Right docks with 2700; all other docks use 0.
			int rotation = 0;
			if (dock == DockArea.Left)
			{
				rotation = 900;
			}
			else if (dock == DockArea.Right)
			{
				rotation = 2700;
			}
			DrawTextStyles styles = RichText ? (DrawTextStyles.NoClip | DrawTextStyles.RichText) : DrawTextStyles.NoClip;
			DrawText drawText = new DrawText(color, alignment, lineAlignment, styles, rotation, true);
			drawText.DrawString(detector.m_gx, Font, text, ref rect);
			drawText.Dispose();
		}

		/// <summary>
		/// Returns Size.Empty for empty text, so no row is reserved. With a frame ambient it adds
		/// physical indentation to the width and separation to the height. Example: 80x15 text with
		/// indentation 0 and separation 2 at 1:1 gives 80x17, or 17x80 when transposed for a Left
		/// dock.
		/// </summary>
		private Size MeasureTitle(DravoTec.WinForms.Internal.IGraphicsEx gx, bool transpose)
		{
			if (string.IsNullOrEmpty(text))
			{
				return Size.Empty;
			}
			Size result = gx.MeasureString(text, Font).ToSize();
			if (frameAmbient != null)
			{
				result.Width += ((IAmbientDisplay)frameAmbient).LogicalToPhysical(indentation);
				result.Height += ((IAmbientDisplay)frameAmbient).LogicalToPhysical(separation);
			}
			if (transpose && IsVertical)
			{
				ChartUtil.SwapSize(ref result);
			}
			return result;
		}

		internal int GetTitleHeight(DravoTec.WinForms.Internal.IGraphicsEx gx)
		{
			// Untransposed, so the result is the row height whatever the dock.
			return MeasureTitle(gx, false).Height;
		}

		internal void LayoutTitle(DravoTec.WinForms.Internal.IGraphicsEx gx, RepaintFlags rpf, ref Rectangle rect, ref int maxWidth)
		{
			RepaintFlags repaintFlags = GetRepaintFlag(dock);
			// The title counts only if its dock bit is among the requested flags and it is neither
			// hidden nor floating; maxWidth keeps the widest title, and GetRowRect reserves the
			// height.
			if ((repaintFlags & rpf) != 0 && (flags & (TitleFlags.Hidden | TitleFlags.Floating)) == 0)
			{
				Size size = MeasureTitle(gx, false);
				maxWidth = Math.Max(maxWidth, size.Width);
				ChartUtil.GetRowRect(ref rect, repaintFlags & rpf, size.Height);
			}
		}

		internal static RepaintFlags GetRepaintFlag(DockArea dockArea)
		{
			// One bit per dock value: value n maps to 1<<n, so 3 gives 8.
			return (RepaintFlags)(1 << (int)dockArea);
		}

		protected void UpdateMargin()
		{
			// Used by setters that change the title's size; setters that change only its
			// appearance call Repaint instead.
			if (frameAmbient != null)
			{
				frameAmbient.UpdateMargin(GetRepaintFlag(dock));
			}
		}

		protected void Repaint()
		{
			if (frameAmbient != null)
			{
				((IAmbientDisplay)frameAmbient).Repaint();
			}
		}

		internal TitleFlags Flags
		{
			get
			{
				return flags;
			}
			set
			{
				flags = value;
			}
		}

		internal StringAlignment LineAlignmentDefault
		{
			get
			{
				return lineAlignmentDefault;
			}
			set
			{
				lineAlignmentDefault = value;
			}
		}

		internal StringAlignment AlignmentDefault
		{
			get
			{
				return alignmentDefault;
			}
			set
			{
				alignmentDefault = value;
			}
		}

		protected virtual DockArea DefaultDock
		{
			get
			{
				return dock;
			}
		}

		private bool IsVertical
		{
			get
			{
				return ChartUtil.IsVerticalDock(dock);
			}
		}

		internal DockArea Dock
		{
			get
			{
				return dock;
			}
			set
			{
				// With FixedDock set, a new dock value is silently ignored.
				if ((flags & TitleFlags.FixedDock) == 0)
				{
					dock = value;
				}
			}
		}

		public override string ToString()
		{
			return !string.IsNullOrEmpty(text) ? text : "<empty>";
		}

		[NotifyParentProperty(true)]
		[SfxDescription("Title.TextColor")]
		public Color TextColor
		{
			get
			{
				return textColor.Get(frameAmbient);
			}
			set
			{
				textColor.Set(value);
				Repaint();
			}
		}

		[NotifyParentProperty(true)]
		[SfxDescription("Title.Text")]
		[DefaultValue(null)]
		public string Text
		{
			get
			{
				return text;
			}
			set
			{
				text = value;
				UpdateMargin();
			}
		}

		[SfxDescription("Title.BackColor")]
		[NotifyParentProperty(true)]
		public Color BackColor
		{
			get
			{
				return backColor.Get(frameAmbient);
			}
			set
			{
				backColor.Set(value);
				Repaint();
			}
		}

		[NotifyParentProperty(true)]
		[SfxDescription("Title.Alignment")]
		public StringAlignment Alignment
		{
			get
			{
				return alignment;
			}
			set
			{
				alignment = value;
				Repaint();
			}
		}

		[NotifyParentProperty(true)]
		[SfxDescription("Title.LineAlignment")]
		public StringAlignment LineAlignment
		{
			get
			{
				return lineAlignment;
			}
			set
			{
				lineAlignment = value;
				Repaint();
			}
		}

		[NotifyParentProperty(true)]
		[SfxDescription("Title.Font")]
		public Font Font
		{
			get
			{
				return font.Get(frameAmbient);
			}
			set
			{
				font.Set(value);
				UpdateMargin();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Link Link
		{
			get
			{
				// Created on first access with the ambient as its host; SetAmbient re-initializes
				// an existing link.
				if (link == null)
				{
					link = new Link(this, (ILinkHost)ambient, false);
				}
				return link;
			}
		}

		[SfxDescription("Title.Separation")]
		[DefaultValue(2)]
		[NotifyParentProperty(true)]
		public int Separation
		{
			get
			{
				return separation;
			}
			set
			{
				separation = value;
				UpdateMargin();
			}
		}

		[NotifyParentProperty(true)]
		[DefaultValue(0)]
		[SfxDescription("Title.Indentation")]
		public int Indentation
		{
			get
			{
				return indentation;
			}
			set
			{
				indentation = value;
				UpdateMargin();
			}
		}

		[SfxDescription("Title.RichText")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool RichText
		{
			get
			{
				// Backed by the RichText bit of flags; the setter only repaints.
				return (Flags & TitleFlags.RichText) != 0;
			}
			set
			{
				if (value)
				{
					Flags |= TitleFlags.RichText;
				}
				else
				{
					Flags &= ~TitleFlags.RichText;
				}
				Repaint();
			}
		}

		/// <summary>
		/// Designer convention: the colors and font are serialized only when set explicitly, and
		/// the alignments only when they differ from their defaults.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !textColor.IsFromAmbient;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeBackColor()
		{
			return !backColor.IsFromAmbient;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeFont()
		{
			return !font.IsFromAmbient;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAlignment()
		{
			return alignment != alignmentDefault;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeLineAlignment()
		{
			return lineAlignment != lineAlignmentDefault;
		}
	}
}
