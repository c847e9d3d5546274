/*
 * Models a labelled constant-value line across one chart axis, with its style flags held in the
 * single m_style bitmask. PaintLine draws the line and then its optional label, and is called for
 * a backdrop pass and a front pass. Serialize reads or writes the state in sections chosen by the
 * archive's FileContents flags. Font and text colour come from Ambient unless set explicitly, so
 * SetAmbient must run before they resolve. Setters that can change label size or placement call
 * Repaint2nd for a layout repaint, while the others call Repaint.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Text;
using System.Drawing.Design;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;

namespace DravoTec.WinForms
{
	[System.ComponentModel.TypeConverter(typeof(InstanceDescriptorConverter))]
	public class CustomGridLine : DravoTec.WinForms.Line, IRequiresAmbient, IRequiresIndex, ILabelOwner, IPersistable, IUIObject, IDisposable, IHighlightObject, ILegendBoxItem
	{
		#region Construction
		public CustomGridLine()
			: base(ElementColor.CustomGridLine)
		{
			// Starts with an empty label and ambient-backed font and text colour, so nothing is
			// stored until the caller sets a value.
			m_text = String.Empty;
			m_textColor = new AmbientColor(ElementColor.CustomGridLineText);
			this.m_font = new AmbientFont();
			this.m_highlight = new ConditionalHighlightAttributes();
		}
		public CustomGridLine(double value, string text)
			: this()
		{
			this.m_value = value;
			this.m_text = text;
		}
		#endregion

		#region IDisposable overloads
		/// <summary>
		/// Disposes only the font holder; the link and highlight objects are left alone.
		/// </summary>
		void IDisposable.Dispose()
		{
			m_font.Dispose();
		}
		#endregion

		#region IRequiresAmbient Members
		void IRequiresAmbient.SetAmbient(IAmbient _ambient)
		{
			// The link is initialised only if it already exists; a link created later by the Link
			// getter receives Ambient in its constructor instead.
			SetAmbient(_ambient);

			if (m_link != null)
				m_link.Init(this, _ambient);
		}
		#endregion

		#region ILabelOwner Members
		void ILabelOwner.SetCollection(ILabelCollection2 _collection)
		{
			m_collection = _collection;
		}
		#endregion

		#region IRequiresIndex Members
		/// <summary>
		/// The index is reused in the Designer string and in the change notice sent to
		/// m_collection.
		/// </summary>
		void IRequiresIndex.SetIndex(int _index)
		{
			m_index = _index;
		}
		#endregion

		#region IPersistable Members
		void IPersistable.Serialize(bool _bWrite, IPersistBase _archive)
		{
			// Each section runs only when its bit is set in the archive contents, so a partial
			// archive leaves the other fields untouched.
			FileContents contents = (FileContents)_archive.FileContents;
			if ((contents & FileContents.Scale) != 0)
				_archive.Serialize("Value", ref m_value, 0.0);

			if ((contents & FileContents.Text) != 0)
				_archive.Serialize("Text", ref m_text);

			if ((contents & FileContents.General) != 0)
			{
				// The whole bitmask is read first. In UI archives the named entries are then
				// folded into the same bits, so they override what Flags gave.
				m_style = (CustomGridLineStyles)_archive.Serialize("Flags", m_style, CustomGridLineStyles.None);

				if (_archive.Flags.IsFlag(SerializationFlags.UI))
				{
					uint uFlags = (uint)m_style;
					uFlags = ChartUtil.SerializeFlag(_archive, "ShowText", uFlags, 1, true, false);
					uFlags = ChartUtil.SerializeFlag(_archive, "ShowLine", uFlags, 32, true, false);
					uFlags = ChartUtil.SerializeFlag(_archive, "OutsideText", uFlags, 64, false, true);
					m_style = (CustomGridLineStyles)(int)uFlags;
				}

				this.m_alignment = (StringAlignment)_archive.Serialize("Alignment", this.m_alignment, StringAlignment.Near);
				this.m_lineAlignment = (StringAlignment)_archive.Serialize("LineAlignment", this.m_lineAlignment, StringAlignment.Near);
				this.m_link = Link.Deserialize(_archive, this.m_link);
				this.m_highlight = (ConditionalHighlightAttributes)_archive.Serialize("Highlight", this.m_highlight, "ConditionalHighlightAttributes", ObjFlags.None);
			}

			if ((contents & FileContents.Fonts) != 0)
				this.m_font.Serialize("Font", _archive);

			if ((contents & FileContents.ColorsAndStyles) != 0)
			{
				m_textColor.Serialize("TextColor", _archive);
				Serialize(_archive);
			}
		}
		#endregion

		#region Drawing
		/// <summary>
		/// With ShowValue clear, the label is the text alone. Otherwise the formatted value is
		/// appended, with "=" only after non-empty text: text "Target" and value 50 give
		/// "Target=50" if the formatter renders 50 as "50". A null axis yields the text alone.
		/// </summary>
		internal string BuildText(Axis _axis)
		{
			if ((ExtraStyle & CustomGridLineStyles.ShowValue) == 0)
				return m_text;

			StringBuilder sb = new StringBuilder(m_text);
			if (_axis != null)
			{
				if (sb.Length != 0)
					sb.Append("=");
				sb.Append(_axis.GetFormatter().FormatNumber(m_value));
			}
			return sb.ToString();
		}
		internal void PaintLine(MarkHitDetector _data, Axis _axis, bool _bBackdrop)
		{
			IGraphicsEx gx = _data.m_gx;

			// Hidden lines return before CurrentObject is set, so there is nothing to reset.
			if ((ExtraStyle & CustomGridLineStyles.Hide) != 0)
				return;

			ScaleInfoBase scaleInfo = _data.m_scaleInfo;
			gx.CurrentObject = this;

			bool bHorizAxis = _axis.IsHorizontal(scaleInfo);

			HighlightState hls = HighlightState.Normal;
			if (_data.IsHighlightEnabled())
				hls = _data.m_highlightManager.GetState(HighlightType.CustomGridLine, this);

			int nLocation = -1;
			bool bBackOnly = (ExtraStyle & CustomGridLineStyles.BackOnly) != 0;
			// A BackOnly line is drawn only in the backdrop pass and any other line in the front
			// pass. With Show3D, a line that is not BackOnly is drawn in both passes.
			if ((!_bBackdrop && !bBackOnly) || (_bBackdrop && (bBackOnly || _data.IsFlag(AttributesFlags.Show3D))))
				nLocation = _data.DrawAxisLine(_bBackdrop, m_value, _axis, bHorizAxis, this, (ExtraStyle & CustomGridLineStyles.HideLine) == 0, hls);

			// A location of -1 means no line was drawn in this pass, so the label is skipped too.
			// It is also skipped in a rotated view.
			bool bShowText = !_data.m_rotatedView && (ExtraStyle & CustomGridLineStyles.HideText) == 0 && nLocation != -1;
			if (bShowText)
			{
				Font font = this.Font;
				int nAngle = bHorizAxis ? 900 : 0;

				// ColorText makes the label use the line colour. Monochrome forces black before
				// any highlight adjustment.
				Color colorText = (ExtraStyle & CustomGridLineStyles.ColorText) != 0 ? this.Color : this.TextColor;
				if (_data.IsStyle(ChartStyles.Monochrome))
					colorText = Color.Black;

				if (_data.IsHighlightEnabled())
				{
					colorText = _data.MonochromeColor(colorText, hls);
				}

				StringAlignment sfAlign, sfLineAlign;
				Rectangle rc;
				// Outside text is placed in a margin rectangle instead of the chart area, using
				// the same Near/other split as GetRepaintFlags. Centre alignment always stays
				// inside.
				if ((ExtraStyle & CustomGridLineStyles.OutsideText) != 0 && this.Alignment != StringAlignment.Center)
				{
					Rectangle[] RCs = scaleInfo.GetMarginsArray();
					sfAlign = StringAlignment.Near;
					switch (this.Alignment)
					{
						case StringAlignment.Near:
							// Near text sits at the far end of its margin rectangle, so it lies
							// against the plot.
							sfAlign = StringAlignment.Far;
							if (bHorizAxis)
								rc = RCs[3];
							else
								rc = RCs[0];
							break;
						default:
							if (bHorizAxis)
								rc = RCs[1];
							else
								rc = RCs[2];
							break;
					}
					sfLineAlign = this.LineAlignment;
				}
				else
				{
					rc = scaleInfo.m_rcChart;
					sfAlign = this.Alignment;
					sfLineAlign = this.LineAlignment;
				}

				DrawText dt = new DrawText(colorText, sfAlign, sfLineAlign, DrawTextStyles.SingleLine, nAngle, true);
				string text = this.BuildText(_axis);
				Size sz = gx.MeasureString(text, font).ToSize();
				// Label band centred on the line, two text heights thick: location 200 and height
				// 14 give X (or Y) 186 and size 28, then inset by a margin of two logical units
				// along the line.
				int nMarginLogical = scaleInfo.LogicalToPhysical(2);
				if (bHorizAxis)
				{
					rc.X = nLocation - sz.Height;
					rc.Width = sz.Height * 2;
					rc.Inflate(0, -nMarginLogical);
				}
				else
				{
					rc.Y = nLocation - sz.Height;
					rc.Height = sz.Height * 2;
					rc.Inflate(-nMarginLogical, 0);
				}

				// During hit detection only the label's bounding box is filled with the detector
				// brush. The size is swapped for a horizontal axis because the text there is
				// rotated.
				if (_data.m_bDetecting)
				{
					if (bHorizAxis)
						ChartUtil.SwapSize(ref sz);

					Rectangle rcBounds = ChartUtil.GetTextBounds(ref rc, ref sz, bHorizAxis ? this.LineAlignment : sfAlign, bHorizAxis ? sfAlign : this.LineAlignment, bHorizAxis, false);
					gx.FillRectangle(_data.m_brushFill, rcBounds);
				}
				else
				{
					// The band is rotated before the rotated string is drawn into it.
					if (bHorizAxis)
						ChartUtil.RotateRectangle(ref rc);

					dt.DrawString(gx, font, text, ref rc);
				}
				dt.Dispose();
			}

			gx.CurrentObject = null;
		}
		/// <summary>
		/// Layout repaint for changes that can move or resize the label, which may change margin
		/// space.
		/// </summary>
		private void Repaint2nd()
		{
			if (Ambient != null)
				Ambient.Repaint(RepaintFlags.Layout);
		}
		#endregion

		#region Arrange
		/// <summary>
		/// Margins need reserving only for visible outside text that is not centred. Near maps to
		/// the bottom (horizontal axis) or left margin, and any other alignment to the top or
		/// right.
		/// </summary>
		internal RepaintFlags GetRepaintFlags(ScaleInfoBase _scaleInfo, Axis _axis)
		{
			if ((ExtraStyle & CustomGridLineStyles.OutsideText) == 0 || this.Alignment == StringAlignment.Center || (ExtraStyle & CustomGridLineStyles.HideText) != 0)
				return RepaintFlags.None;

			bool bHorizAxis = _axis.IsHorizontal(_scaleInfo);
			if (this.Alignment != StringAlignment.Near)
				return bHorizAxis ? RepaintFlags.MarginTop : RepaintFlags.MarginRight;
			return bHorizAxis ? RepaintFlags.MarginBottom : RepaintFlags.MarginLeft;
		}
		#endregion

		#region IUIObject Members
		HitType IHitTestElement.HitType { get { return HitType.CustomGridLine; } }
		object IHitTestElement.ContextData { get { return null; } }
		int IUIObject.GetCommandMenu()
		{
			// Syncs the menu's ShowText check mark with the current state before returning the
			// menu id.
			Ambient.GetCommand(CommandId.ShowText).Checked = ShowText;
			return 39;
		}
		void IUIObject.OnCommandEvent(object _sender, CommandsEventArgs e, ref bool a_bCheckAll)
		{
			switch ((CommandId)e.nID)
			{
				case CommandId.ShowText:
					ShowText = !ShowText;
					break;
				case CommandId.Color:
					{
						Color clr = this.Color;
						// Keeps the current alpha and takes only the palette colour's RGB.
						Color = Color.FromArgb(clr.A, Ambient.GetPaletteColor(e.nID2));
					}
					break;
				case CommandId.TextColor:
					{
						Color clr = this.TextColor;
						TextColor = Color.FromArgb(clr.A, Ambient.GetPaletteColor(e.nID2));
						break;
					}
				case CommandId.Font:
					Font = ChartUtil.EditFont(Font, ref a_bCheckAll);
					break;
				case CommandId.PointLabels:
				case CommandId.Gallery:
					// These commands are not handled here; bContinue passes them on.
					e.bContinue = true;
					break;
			}
		}
		string IUIObject.GetString(UIString _id)
		{
			switch (_id)
			{
				case UIString.QualifiedName:
					return BuildText(null);
				case UIString.Designer:
					// Designer path is "G", this line's index, then the axis's own designer
					// string. It is null while the line is detached from an axis.
					if (Axis != null)
						return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", 'G', this.m_index, ((IUIObject)Axis).GetString(UIString.Designer));
					else
						return null;
			}
			return null;
		}
		object IUIObject.GetValue(UIValue _id)
		{
			switch (_id)
			{
				case UIValue.MarkupColor:
					return Color;
				case UIValue.MarkupLink:
					return this.m_link;
				case UIValue.MarkupTextColor:
					return TextColor;
			}
			return null;
		}
		bool IUIObject.MouseTrack(int _x, int _y)
		{
			return false;
		}
		#endregion

		#region IHighlightObject Members
		bool IHighlightObject.IsHighlight(Chart _chart, object _relatedContext, HighlightEventArgs _e)
		{
			// Always reports a match and leaves the real resolution to CustomGridLineResolver.
			_e.Resolver = new CustomGridLineResolver(_chart, this);
			return true;
		}
		#endregion

		#region Object overloads
		public override string ToString()
		{
			if (!String.IsNullOrEmpty(m_text))
				return m_text;

			// Falls back to the value when there is no text, formatted with the current culture.
			return String.Format(System.Globalization.CultureInfo.CurrentCulture, "Constant {0}", m_value);
		}
		#endregion

		#region Properties
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Axis Axis
		{
			get { return m_axis; }
			internal set { m_axis = value; }
		}
		[DefaultValue(0.0)]
		public double Value
		{
			get { return m_value; }
			set
			{
				m_value = value;
				Repaint();
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public CustomGridLineStyles ExtraStyle
		{
			get { return m_style; }
			set
			{
				m_style = value;
				Repaint2nd();
			}
		}
		public Color TextColor
		{
			get { return m_textColor.Get(Ambient); }
			set
			{
				m_textColor.Set(value);
				Repaint();
			}
		}
		[DefaultValue("")]
		public string Text
		{
			get { return m_text; }
			set
			{
				// The collection is told before the assignment, so it receives the old text.
				if (m_collection != null)
					m_collection.Changed(m_index, m_text);
				m_text = value;
				Repaint2nd();
			}
		}

		[DefaultValue(StringAlignment.Near)]
		public StringAlignment Alignment
		{
			get { return this.m_alignment; }
			set
			{
				this.m_alignment = value;
				Repaint2nd();
			}
		}

		[DefaultValue(StringAlignment.Near)]
		public StringAlignment LineAlignment
		{
			get { return this.m_lineAlignment; }
			set
			{
				this.m_lineAlignment = value;
				Repaint();
			}
		}

		public Font Font
		{
			get { return this.m_font.Get(Ambient); }
			set
			{
				this.m_font.Set(value);
				Repaint2nd();
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ConditionalHighlightAttributes Highlight
		{
			get
			{
				return this.m_highlight;
			}
		}

		[DefaultValue(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool ShowText
		{
			// ShowText, ShowLine and OutsideText are views over bits in m_style, which is why they
			// are hidden from designer serialization.
			get { return (ExtraStyle & CustomGridLineStyles.HideText) == 0; }
			set
			{
				if (value)
					m_style &= ~CustomGridLineStyles.HideText;
				else
					m_style |= CustomGridLineStyles.HideText;
				Repaint2nd();
			}
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(true)]
		public bool ShowLine
		{
			get { return (ExtraStyle & CustomGridLineStyles.HideLine) == 0; }
			set
			{
				if (value)
					m_style &= ~CustomGridLineStyles.HideLine;
				else
					m_style |= CustomGridLineStyles.HideLine;
				Repaint();
			}
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(false)]
		public bool OutsideText
		{
			get { return (ExtraStyle & CustomGridLineStyles.OutsideText) != 0; }
			set
			{
				if (value)
					m_style |= CustomGridLineStyles.OutsideText;
				else
					m_style &= ~CustomGridLineStyles.OutsideText;
				Repaint2nd();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public Link Link
		{
			get
			{
				// Created on first access, so reading this property always yields a non-null link.
				if (m_link == null)
					m_link = new Link(this, Ambient, false);
				return this.m_link;
			}
		}
		#endregion

		#region ShouldSerialize
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeFont()
		{
			// Only a font set explicitly on this line is serialized, not one inherited from
			// Ambient.
			return !m_font.IsFromAmbient;
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !m_textColor.IsFromAmbient;
		}
		#endregion

		private ILabelCollection2 m_collection;
		private double m_value;
		private CustomGridLineStyles m_style;
		private string m_text;
		private AmbientColor m_textColor;
		private AmbientFont m_font;
		private Link m_link;
		private StringAlignment m_alignment;
		private StringAlignment m_lineAlignment;
		/// <summary>
		/// Position in the owning collection, assigned through IRequiresIndex.
		/// </summary>
		private int m_index;
		private Axis m_axis;
		private ConditionalHighlightAttributes m_highlight;
	}
}
