/*
 * Provides an editor page for the appearance of one chart series or of all series at once. Bind
 * chooses the target and its index, and the controls are built only when the page first becomes
 * visible. OnInit then copies the target's values into the controls and into working fields such
 * as colors, fill mode, border effect and gallery. The event handlers change those working fields,
 * toggle which controls are enabled, and redraw the owner-drawn lists that preview the current
 * colors. Reset writes everything back to the chart and repaints it, so it expects Bind and
 * Initialize to have run first.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;
using System.Resources;
using System.Drawing.Drawing2D;

namespace DravoTec.WinForms.Internal.UI
{
	/// <summary>
	/// A page for chart series editing.
	/// </summary>
	internal sealed class SeriesEditorPanel : AxisTabPageBase
	{
        #region white space

        private System.Windows.Forms.GroupBox groupMarker;
		private System.Windows.Forms.GroupBox groupAppearence;
		private System.Windows.Forms.CheckBox						checkPointLabels;
		private System.Windows.Forms.Label							lbMarkerShape;
		private System.Windows.Forms.GroupBox						groupFill;
		private System.Windows.Forms.CheckBox						checkUseBorderForLines;
		private System.Windows.Forms.Label							lbFillColor;
        private Label lbScheme;
        private Label lbGallery;
        private CommandDropDown cbFillColor;
        private Label lbMarkerSize;
        private ComboBox cbMarkerShape;
        private Label lbBorderStyle;
        private ComboBox cbBorderStyle;
        private Label lbBorderWeight;
        private Label lbPattern;
        private ComboBox cbPattern;
        private Label lbAlternateColor;
        private Label lbBorderColor;
        private ComboBox cbBorderWeight;
        private Label lbSeries;
        private Label lbBorderEffect;
        private ComboBox cbBorderEffect;
        private NumericUpDown udMarkerSize;
        private CheckBox checkBorder;
        private RadioButton radioSquare;
        private RadioButton radioCylinder;
        private RadioButton radioCone;
        private Label lbGapWidth;
        private NumericUpDown udGapWidth;
        private GroupBox groupBar;
        private CommandDropDown cbAlternateColor;
        private CommandDropDown cbBorderColor;
        private CommandComboBox cbGallery;
        private CommandComboBox cbScheme;
        /// <summary>
        /// Resource set from the constructor; Initialize wraps it in a ResourceLookup to create
        /// every control by name.
        /// </summary>
        private ResourceSet m_sys;

        #endregion

        /// <summary>
        /// Passed to IsChangeAllowed in OnInit: the first when all series are edited (m_idx == -1),
        /// the second for a single series.
        /// </summary>
        private const AllowChanges AllSeriesGalleryChange = (AllowChanges)4;
        private const AllowChanges SeriesGalleryChange = (AllowChanges)8;
        /// <summary>
        /// Flags handed to m_ch.Repaint at the end of Reset.
        /// </summary>
        private const RepaintFlags ApplyRepaintFlags = (RepaintFlags)0x1F0020;

        /// <summary>
        /// Chart bound in Bind; the same object serves as m_amb for the string table, default
        /// series colors and palette colors.
        /// </summary>
        private Chart m_ch;
        private IAmbient m_amb;
        /// <summary>
        /// Attributes read by OnInit; Reset writes to them only when m_idx is negative, otherwise
        /// it writes to m_ch.Series[m_idx].
        /// </summary>
        private SeriesAttributes m_s;
        /// <summary>
        /// Series index being edited, or -1 meaning all series; it decides which colors are applied
        /// and which fill controls are enabled.
        /// </summary>
        private int m_idx;
        /// <summary>
        /// Translucent highlight brush made once in Initialize, used by FillItem for selected
        /// entries and disposed in OnHandleDestroyed.
        /// </summary>
        private Brush m_brHighlighted;
        /// <summary>
        /// Working gallery choice: values up to 20 are resolved through AllSeries, larger values
        /// are command IDs resolved through the chart's extensions (see ms_type).
        /// </summary>
        private DravoTec.WinForms.Gallery enPoint;
        /// <summary>
        /// Set by RefreshControls from the OneSeries gallery flag; RefreshFillControls disables all
        /// fill controls while it is true.
        /// </summary>
        private bool m_bOneSeries;
        private BarShape m_barShape;
        /// <summary>
        /// Properties of the gallery type in enPoint; ms_type must run after enPoint changes before
        /// any flag here is tested.
        /// </summary>
        private GalleryProp m_gp;
        private FillMode m_fillMode;
        /// <summary>
        /// Working colors and effect, changed by the picker handlers and written back in Reset; the
        /// drawing routines also use them for their previews.
        /// </summary>
        private Color m_colPoint;
        private Color m_colAltPoint;
        private Color m_colBorder;
        private BorderEffect m_borderEffect;

        /// <summary>
		/// Constructor.
		///	</summary>
        public SeriesEditorPanel(ResourceSet rSet)
		{
            // Only stores the resources; no controls exist until the page is first shown.
            m_sys = rSet;
		}

        public override void Bind(object context, IUIObject data, ControlFactory container)
        {
            // The context must be a Chart, since the direct cast throws InvalidCastException for
            // anything else.
            m_ch = (Chart)context;
            m_amb = m_ch;
            Text = m_amb.GetStringFromTable("Series");
            PointHitElement _item = data as PointHitElement;
            if (_item != null)
            {
                // When IsDesignMode is true, the chart's own series object is edited; otherwise a new
                // SeriesAttributes for that index is used.
                m_s = m_ch.IsDesignMode ? m_ch.Series[_item.SeriesIndex()] : new SeriesAttributes(m_ch, _item.SeriesIndex());
                m_idx = _item.SeriesIndex();
            }
            else
            {
                // A SeriesAttributes object supplies its own index through its Series property.
                SeriesAttributes attrs = data as SeriesAttributes;
                if (attrs != null)
                {
                    m_s = attrs;
                    m_idx = attrs.Series;
                }
                else
				{
                    // Any other data, null included, selects AllSeries, and -1 marks the
                    // all-series case for the rest of the class.
                    m_s = m_ch.AllSeries;
                    m_idx = -1;
                }
            }
        }

        public override bool IsReady()
        {
            // The page has no validation, so it always reports ready.
            return true;
        }

		/// <summary>
		/// Responds to a visibility change.
		///	</summary>
		/// <param name="ev">Descriptor of the event.</param>
        protected override void OnVisibleChanged(EventArgs ev)
		{
			// Initialize adds child controls, so the Controls.Count check makes the build happen
			// only on the first time the page becomes visible.
			if (Visible)
			{	
				// Start initialization
                if (Controls.Count == 0)
                    Initialize();
			}
		}

		/// <summary>
		/// Disposes the highlight brush.
		///	</summary>
        protected override void OnHandleDestroyed(EventArgs e)
		{
            // The brush is null if the page was never shown, because only Initialize creates it.
            base.OnHandleDestroyed(e);
            if (m_brHighlighted != null)
                m_brHighlighted.Dispose();
		}

		/// <summary>
		/// Sets up the user interface.
		///	</summary>
		private void Initialize()
		{
			// An alpha of 64 out of 255 keeps the system highlight color see-through over the list
			// entries.
			if (m_brHighlighted == null)
				m_brHighlighted = new SolidBrush(Color.FromArgb(64, SystemColors.Highlight.R, SystemColors.Highlight.G, SystemColors.Highlight.B));

            // Layout stays suspended while about thirty controls are created, and
            // ResumeLayout(false) at the end skips an immediate layout pass.
            SuspendLayout();

            ResourceLookup _r = new ResourceLookup(m_sys, typeof(SeriesEditorPanel));
			CommandCollection	commands = m_ch.Commands;

            lbBorderColor = ControlFactory.CreateLabel(_r, "lbBorderColor");
            checkUseBorderForLines = ControlFactory.CreateCheckBox(_r, "checkUseBorderForLines");
            lbFillColor = ControlFactory.CreateLabel(_r, "lbFillColor");
            // Each color picker starts from the target's current ARGB value; the same applies to
            // the border and alternate colors below.
            cbFillColor = ControlFactory.CreateColorPicker(_r, "cbFillColor", commands, 19, m_s.Color.ToArgb());
            checkPointLabels = ControlFactory.CreateCheckBox(_r, "checkPointLabels");
			udMarkerSize = ControlFactory.CreateNumericUpDown(_r, "udMarkerSize");
			lbMarkerSize = ControlFactory.CreateLabel(_r, "lbMarkerSize");
            cbMarkerShape = ControlFactory.CreateComboBox(_r, "cbMarkerShape");
            lbMarkerShape = ControlFactory.CreateLabel(_r, "lbMarkerShape");
            lbGallery = ControlFactory.CreateLabel(_r, "lbGallery");
            cbGallery = ControlFactory.CreateCommandCombo(_r, "cbGallery", commands, 27, 41, -1);
            cbBorderStyle = ControlFactory.CreateComboBox(_r, "cbBorderStyle");
            cbBorderColor = ControlFactory.CreateColorPicker(_r, "cbBorderColor", commands, 19, m_s.Border.Color.ToArgb());
            lbBorderWeight = ControlFactory.CreateLabel(_r, "lbBorderWeight");
            lbBorderStyle = ControlFactory.CreateLabel(_r, "lbBorderStyle");
            cbBorderWeight = ControlFactory.CreateComboBox(_r, "cbBorderWeight");
            lbSeries = ControlFactory.CreateLabel(_r, "lbSeries");
            lbBorderEffect = ControlFactory.CreateLabel(_r, "lbBorderEffect");
            cbBorderEffect = ControlFactory.CreateComboBox(_r, "cbBorderEffect");
            lbScheme = ControlFactory.CreateLabel(_r, "lbScheme");
            cbScheme = ControlFactory.CreateCommandCombo(_r, "cbScheme", commands, -1, 68, -1);
            lbPattern = ControlFactory.CreateLabel(_r, "lbPattern");
            cbPattern = ControlFactory.CreateComboBox(_r, "cbPattern");
            lbAlternateColor = ControlFactory.CreateLabel(_r, "lbAlternateColor");
            cbAlternateColor = ControlFactory.CreateColorPicker(_r, "cbAlternateColor", commands, 19, m_s.AlternateColor.ToArgb());
            checkBorder = ControlFactory.CreateCheckBox(_r, "checkBorder");
            lbGapWidth = ControlFactory.CreateLabel(_r, "lbGapWidth");
            udGapWidth = ControlFactory.CreateNumericUpDown(_r, "udGapWidth");
            radioSquare = ControlFactory.CreateRadioButton(_r, "radioSquare");
            radioCylinder = ControlFactory.CreateRadioButton(_r, "radioCylinder");
            radioCone = ControlFactory.CreateRadioButton(_r, "radioCone");

            // A minimum of 1 is only the default; OnInit lowers it if the stored marker size is
            // smaller.
            udMarkerSize.Minimum = 1;
			udGapWidth.Increment = 10;
            // groupAppearence is created under the resource key "groupBorder"; RefreshControls
            // later switches its title between "Border" and "Line".
            groupFill = ControlFactory.CreateGroupBox(_r, "groupFill", new System.Windows.Forms.Control[] { lbFillColor, cbFillColor, lbScheme, cbScheme, lbPattern, cbPattern, lbAlternateColor, cbAlternateColor });
            groupMarker = ControlFactory.CreateGroupBox(_r, "groupMarker", new System.Windows.Forms.Control[] { udMarkerSize, lbMarkerSize, cbMarkerShape, lbMarkerShape, checkUseBorderForLines });
            groupBar = ControlFactory.CreateGroupBox(_r, "groupBar", new System.Windows.Forms.Control[] { lbGapWidth, udGapWidth, radioSquare, radioCylinder, radioCone });
            groupAppearence = ControlFactory.CreateGroupBox(_r, "groupBorder", new System.Windows.Forms.Control[] { cbBorderStyle, cbBorderColor, lbBorderWeight, lbBorderStyle, lbBorderColor, cbBorderWeight, lbBorderEffect, cbBorderEffect, checkBorder });


            // Reset and the drawing handlers cast SelectedIndex or e.Index straight to these
            // enums, so list position must equal enum value.
            cbMarkerShape.SetList(typeof(DravoTec.WinForms.MarkerShape));
			cbPattern.SetList(typeof(System.Drawing.Drawing2D.HatchStyle));
			cbBorderStyle.SetList(typeof(System.Drawing.Drawing2D.DashStyle));
			// Drops the last dash style from the list, leaving one entry fewer than the enum.
			cbBorderStyle.Items.RemoveAt(cbBorderStyle.Items.Count - 1);
			// Weight entries map to widths by index: Reset stores SelectedIndex + 1 and OnInit
			// selects Width - 1, so entry 0 means width 1.
			cbBorderWeight.SetList(1, 5);
			cbBorderEffect.SetList(typeof(DravoTec.WinForms.BorderEffect));

			// Owner drawing lets each entry preview its shape, pattern, dash, weight or effect in
			// the current colors.
			cbMarkerShape.DrawMode		= DrawMode.OwnerDrawFixed;
			cbPattern.DrawMode			= DrawMode.OwnerDrawFixed;
			cbBorderStyle.DrawMode		= DrawMode.OwnerDrawFixed;
			cbBorderWeight.DrawMode		= DrawMode.OwnerDrawFixed;
			cbBorderEffect.DrawMode		= DrawMode.OwnerDrawFixed;


			cbMarkerShape.DrawItem		+= new DrawItemEventHandler(Marker_DrawItem);
			cbPattern.DrawItem			+= new DrawItemEventHandler(Pattern_DrawItem);
			cbBorderStyle.DrawItem		+= new DrawItemEventHandler(Style_DrawItem);
			cbBorderWeight.DrawItem		+= new DrawItemEventHandler(Weight_DrawItem);
			cbBorderEffect.DrawItem		+= new DrawItemEventHandler(Effect_DrawItem);
			// SelectionChangeCommitted fires only on user choices, so the SelectedIndex
			// assignments in OnInit do not run these handlers.
			cbBorderEffect.SelectionChangeCommitted		+= new EventHandler(BorderEffect_SelectionChanged);
			cbScheme.SelectionChangeCommitted			+= new EventHandler(cbStyle_SelectedValueChanged);
			cbGallery.SelectionChangeCommitted			+= new EventHandler(cbGallery_SelectedValueChanged);
            cbAlternateColor.AddSelectionChanged(new EventHandler(p_color_selection_changed2));
            cbFillColor.AddSelectionChanged(new EventHandler(p_color_selection_changed));
            cbBorderColor.AddSelectionChanged(new EventHandler(p_color_selection_changed3));
			// Attached before OnInit, so the Checked assignment there already runs
			// RefreshBorderState once.
			checkBorder.CheckedChanged					+= new EventHandler(OnCheckChanged);

            Controls.AddRange(new System.Windows.Forms.Control[] {
																	checkPointLabels,
																	groupMarker,
																	groupBar,
																	groupAppearence,
																	groupFill,
																	lbSeries,
																	lbGallery,
                                                                    cbGallery
																 });

			OnInit();

			// Attached only after OnInit, so the Checked assignment there does not call
			// RefreshControls; OnInit calls it at its end instead.
			checkUseBorderForLines.CheckedChanged += new EventHandler(OnBorderForLinesChanged);

            ResumeLayout(false);
		}

        /// <summary>
        /// Aplies data to series.
        /// </summary>
        public override void Reset()
		{
			// Writes the working values and control states back to the chart. It reads controls
			// that Initialize creates, so the page must have been shown first.
			CultureInfo ci = CultureInfo.CurrentCulture;
			SeriesAttributes self;

			if (m_idx >= 0)
				self = m_ch.Series[m_idx];
			else
				self = m_s;

            // A gallery change goes through the chart using m_idx, so -1 applies it to all series.
            if (self.Gallery != enPoint)
                m_ch.SetSeriesGallery(m_idx, (int) enPoint);

            // Fill colors are written only for a single series; for all series the color pickers
            // stay disabled (RefreshFillControls), so their working values are not applied.
            if (m_idx >= 0)
            {
                if (self.Color != m_colPoint)
                    self.Color = m_colPoint;

                if (self.AlternateColor != m_colAltPoint)
                    self.AlternateColor = m_colAltPoint;
            }

            // SelectedIndex is -1 when nothing is chosen, and in that case the marker shape is
            // left unchanged.
            Int32 _tmp32 = cbMarkerShape.SelectedIndex;
            if (_tmp32 >= 0)
                self.MarkerShape = (MarkerShape) _tmp32;

            self.FillMode = m_fillMode;
            HatchStyle _pattern = (HatchStyle) cbPattern.SelectedIndex;
            if (self.Pattern != _pattern)
				self.Pattern = _pattern;

            // Refreshes m_gp for the final gallery before the NeedPen test decides where weight
            // and style go.
            ms_type();
            Boolean _needPen = (m_gp & GalleryProp.NeedPen) != 0;
            // For a pen gallery, weight and style always go to Line and also to Border when the
            // border is used for lines; other galleries write only Border. For example, a line
            // gallery with the box unchecked changes Line alone.
            if (_needPen)
            {
                self.Line.Width = (short)(cbBorderWeight.SelectedIndex + 1);
                self.Line.Style = (DashStyle) cbBorderStyle.SelectedIndex;
            }

            if (!_needPen || checkUseBorderForLines.Checked)
            {
                self.Border.Width = (short)(cbBorderWeight.SelectedIndex + 1);
                self.Border.Style = (DashStyle) cbBorderStyle.SelectedIndex;
            }

            if (self.Border.Color != m_colBorder)
                self.Border.Color = m_colBorder;

            self.Border.Effect = m_borderEffect;
            self.Border.Visible = checkBorder.Checked;
            self.Border.UseForLines = checkUseBorderForLines.Checked;
            self.PointLabels.Visible = checkPointLabels.Checked;
            self.MarkerSize = System.Convert.ToInt16(udMarkerSize.Value, ci);
            // Volume is stored as the inverse of gap width: a gap of 30 gives Volume 70, and
            // OnInit reverses this.
            self.Volume = (short)(100 - Convert.ToInt16(udGapWidth.Value, ci));

			// If neither Square nor Cylinder is checked, Cone is stored.
			if (radioSquare.Checked)
				self.BarShape = BarShape.Square;
			else if (radioCylinder.Checked)
				self.BarShape = BarShape.Cylinder;
			else
				self.BarShape = BarShape.Cone;

            // Only a single series is trimmed against the all-series values.
            if (m_idx != -1)
                FindCommon(self);

            m_ch.Repaint(ApplyRepaintFlags);
		}

        /// <summary>
        /// Removes the attributes of the series whose values equal those of all series.
        /// </summary>
        /// <param name="s">Current series object.</param>
        private void FindCommon(SeriesAttributes s)
		{
            // Takes the value count minus one as the highest code, which relies on AttributeCode
            // values being consecutive from 0. Codes below BarShape are not compared.
            AttributeCode _last = (AttributeCode)(Enum.GetValues(typeof(AttributeCode)).Length - 1);
            SeriesAttributes _all = m_ch.AllSeries;
            for (AttributeCode _attr = AttributeCode.BarShape; (int)_attr <= (int)_last; _attr++)
            {
                Object _val1 = _all.GetAttribute(_attr, false);
                Object _val2 = s.GetAttribute(_attr, false);
                // An attribute is removed only when both lookups return a value and the two are
                // equal, so values unset on either side are kept.
                if (_val1 != null && _val2 != null && _val1.Equals(_val2))
                    s.RemoveAttribute(_attr);
            }
            // Called once after the loop to notify the chart about all removals together.
            m_ch.OnAttributeChange(AttributeCode.DelayedMultiMask);
		}

		/// <summary>
		/// Fills the dialog with data members.
		///	</summary>
		private void OnInit()
		{
			if (m_idx < 0)
                lbSeries.Text = m_amb.GetStringFromTable("AllSeries");
			else
				lbSeries.Text = m_s.ToString();

            // Working fields are loaded before the controls, because the later Refresh calls and
            // owner drawing read them.
            m_fillMode = m_s.FillMode;
            m_colPoint = m_s.Color;
            // An empty series color is replaced by the series' own default color (the first one
            // when all series are edited), so that previews have something to draw with.
            if (m_colPoint.IsEmpty)
                m_colPoint = m_amb.GetDefaultSeriesColor(m_idx < 0 ? 0 : m_idx);

            m_colAltPoint = m_s.AlternateColor;
            enPoint = m_s.Gallery;
            // m_gp must match the stored gallery before NeedPen decides whether Line or Border
            // values fill the weight and style lists.
            ms_type();
            Boolean bNeedPen = (m_gp & GalleryProp.NeedPen) != 0;
            checkUseBorderForLines.Checked = m_s.Border.UseForLines;

            // Mirrors Reset: a pen gallery that does not use its border for lines shows the Line
            // settings, otherwise the Border settings. For example, Width 3 selects entry 2.
            if (bNeedPen && !m_s.Border.UseForLines)
            {
                cbBorderWeight.SelectedIndex = m_s.Line.Width - 1;
                cbBorderStyle.SelectedIndex = (int) m_s.Line.Style;
            }
            else
            {
                cbBorderWeight.SelectedIndex = m_s.Border.Width - 1;
                cbBorderStyle.SelectedIndex = (int) m_s.Border.Style;
            }

            m_borderEffect    = m_s.Border.Effect;
            m_colBorder       = m_s.Border.Color;
            checkBorder.Checked            = m_s.Border.Visible;
            // Scheme, pattern and effect lists are indexed by enum value, matching the casts in
            // the handlers and in Reset.
            cbScheme.SelectedIndex  = (int) m_fillMode;
            cbPattern.SelectedIndex = (int) m_s.Pattern;
            cbBorderEffect.SelectedIndex = (int) m_borderEffect;

            int _galleryIndex;
            // Galleries up to 20 map to list values by enPoint - 1 + 41, so gallery 3 becomes 43;
            // larger values are looked up as command indexes by ID.
            if ((int) enPoint > 20)
            {
                ICommandCollection commands = m_ch.Commands;
                _galleryIndex = commands.GetCommandIndexFromID((int) enPoint);
            }
            else
                _galleryIndex = (int) enPoint - 1 + 41;

            // The combo items are compared by value, and an index missing from the items gives -1,
            // which clears the selection.
            cbGallery.SelectedIndex = cbGallery.Items.IndexOf(_galleryIndex);
            checkPointLabels.Checked = m_s.PointLabels.Visible;
            int _met = (int) m_s.MarkerShape;
            if (_met >= 0)
                cbMarkerShape.SelectedIndex = _met;

            int _size = m_s.MarkerSize;
            // The range is widened to include the stored size, because NumericUpDown throws
            // ArgumentOutOfRangeException when Value is set outside Minimum..Maximum.
            if (_size < udMarkerSize.Minimum)
                udMarkerSize.Minimum = _size;
            else if (_size > udMarkerSize.Maximum)
                udMarkerSize.Maximum = _size;

            udMarkerSize.Value = _size;
            udGapWidth.Value = (decimal)(100 - m_s.Volume);
            m_barShape = m_s.BarShape;

            // Any shape other than Square or Cone selects the Cylinder radio.
            if (m_barShape == BarShape.Square)
                radioSquare.Checked = true;
            else if (m_barShape == BarShape.Cone)
                radioCone.Checked = true;
            else
                radioCylinder.Checked = true;

            cbGallery.Enabled = m_ch.IsChangeAllowed(m_idx == -1 ? AllSeriesGalleryChange : SeriesGalleryChange);

            // Order matters: RefreshControls sets m_bOneSeries, which RefreshFillControls reads
            // next.
            RefreshControls();
            RefreshFillControls();
            RefreshBorderState();
		}

		private void ms_type()
		{
            // Finds the gallery type object and its sub-index for enPoint, then caches that type's
            // property flags in m_gp. Values up to 20 use enPoint itself as the sub-index; for
            // larger values the extensions return the sub-index.
            IGalleryType _igt;
            int _wnp;
            if ((int) enPoint <= 20)
            {
                IGalleryTypeEx _igte;
                m_ch.AllSeries.ResolveGalleryType(enPoint, out _igt, out _igte);
                _wnp = (int) enPoint;
            }
            else
                _igt = m_ch.Extensions.GetGalleryType((int) enPoint, out _wnp);

            m_gp = _igt.GetProperties(_wnp);
		}

        private void OnCheckChanged(Object sender, System.EventArgs args) => RefreshBorderState();
        private void OnBorderForLinesChanged(Object sender, System.EventArgs args) => RefreshControls();

        /// <summary>
        /// Updates the user interface.
        ///	</summary>
        private void RefreshControls()
        {
            // Shows the marker group for marker galleries and the bar group only for cylinder
            // galleries without markers. Pen galleries disable the border check box and title the
            // group "Line" unless the border is used for lines.
            ms_type();
            m_bOneSeries = (m_gp & GalleryProp.OneSeries) != 0;
            Boolean marker = (m_gp & GalleryProp.Marker) != 0;
            Boolean cylinder = (m_gp & GalleryProp.Cylinder) != 0;
            Boolean pen = (m_gp & GalleryProp.NeedPen) != 0;

            groupMarker.Visible = marker;
            groupBar.Visible = marker ? false : cylinder;
            checkUseBorderForLines.Visible = pen;
            if (pen)
            {
                checkBorder.Enabled = false;
                groupAppearence.Text = m_amb.GetStringFromTable(checkUseBorderForLines.Checked ? "Border" : "Line");
            }
            else
            {
                checkBorder.Enabled = true;
                groupAppearence.Text = m_amb.GetStringFromTable("Border");
            }
            RefreshBorderState();
        }

        private void RefreshFillControls()
        {
            // Fill color needs a single series, a fill mode other than Monochrome, and a gallery
            // without OneSeries; the alternate color needs Pattern or Gradient, and the pattern
            // needs Monochrome or Pattern. With m_idx == -1 all three are disabled.
            Boolean fill = m_idx >= 0 && m_fillMode != FillMode.Monochrome && !m_bOneSeries;
            cbFillColor.Enabled = fill;
            fill = m_idx >= 0 && (m_fillMode == FillMode.Pattern || m_fillMode == FillMode.Gradient) && !m_bOneSeries;
            cbAlternateColor.Enabled = fill;
            cbPattern.Enabled = m_idx >= 0 && (m_fillMode == FillMode.Monochrome || m_fillMode == FillMode.Pattern) && !m_bOneSeries;
        }

        private void RefreshBorderState()
        {
            // With the border box unchecked everything is disabled. While the line pen is being
            // edited, effect and color stay off. Color is also off while an effect is active,
            // since GetLinePen then derives it from the point color.
            Boolean _tmpBool = checkBorder.Checked;
            Boolean line = (m_gp & GalleryProp.NeedPen) != 0 && !checkUseBorderForLines.Checked;

            cbBorderEffect.Enabled = _tmpBool && !line;
            cbBorderColor.Enabled = _tmpBool && !line && m_borderEffect == BorderEffect.None;
            cbBorderWeight.Enabled = _tmpBool;
            cbBorderStyle.Enabled = _tmpBool;
        }

        private Pen GetLinePen(Int32 width, DashStyle style)
        {
            // Builds a preview pen: with no effect the border color is used, otherwise the effect
            // color is derived from the point color, with black standing in for an empty one.
            // Callers dispose the pen.
            var _col = m_colPoint;
            if (_col.IsEmpty)
                _col = Color.Black;

            if (m_borderEffect == BorderEffect.None)
                _col = m_colBorder;
            else
                _col = ChartUtil.GetBorderEffectColor(m_borderEffect, _col);

            Pen pen = new Pen(_col, width)
            {
                DashStyle = style
            };
            return pen;
        }

        #region Drawing routines

        private void Style_DrawItem(Object sender, DrawItemEventArgs e)
		{
			FillItem(sender, e);
            // The index is cast to DashStyle and drawn as a 2-pixel line through the vertical
            // middle; with Y 20 and Bottom 36 the line lies at y 28.
            Pen _pen = GetLinePen(2, (DashStyle) e.Index);
            Int32 _tmpInt32 = (e.Bounds.Y + e.Bounds.Bottom) / 2;
            e.Graphics.DrawLine(_pen, e.Bounds.X + 2, _tmpInt32, e.Bounds.Right - 2, _tmpInt32);
            _pen.Dispose();
		}

		/// <summary>
		/// Draws the given item from the marker list (weight).
		///	</summary>
		/// <param name="sender">Originating object.</param>
		/// <param name="e">Descriptor of the event.</param>
		private void Weight_DrawItem(Object sender, DrawItemEventArgs e)
		{
			FillItem(sender, e);
            // Entry 0 draws a 1-pixel line, matching the SelectedIndex + 1 width stored by Reset.
            Pen _pen = GetLinePen(e.Index + 1, DashStyle.Solid);
            Int32 _tmpInt32 = (e.Bounds.Y + e.Bounds.Bottom) / 2;
            e.Graphics.DrawLine(_pen, e.Bounds.X + 2, _tmpInt32, e.Bounds.Right - 2, _tmpInt32);
            _pen.Dispose();
		}

		/// <summary>
		/// Draws the given item from the marker list.
		///	</summary>
		/// <param name="sender">Originating object.</param>
		/// <param name="e">Descriptor of the event.</param>
		private void Marker_DrawItem(Object sender, DrawItemEventArgs e)
		{
			FillItem(sender, e);

			// An index below 0 comes for the empty edit area, so only the background is painted.
			if (e.Index < 0) return;
			var _brush = new SolidBrush(m_colPoint);
            Pen _pen = GetLinePen(1, DashStyle.Solid);
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            var _gx = new GraphicsEx(e.Graphics);
            // Draws the shape centered, with a radius of half the item height minus 2, filled with
            // the point color and outlined with the preview pen.
            MarkHitDetector.DrawMarker(_gx, e.Bounds.X + e.Bounds.Width / 2, e.Bounds.Y + e.Bounds.Height / 2,
                e.Bounds.Height / 2 - 2, (MarkerShape)e.Index, _brush, _pen, _pen, false, null, null, m_colPoint);
			_pen.Dispose();
			_brush.Dispose();
		}

		/// <summary>
		/// Draws a possible point type combination.
		///	</summary>
		/// <param name="sender">Originating object.</param>
		/// <param name="e">Descriptor of the event.</param>
		private void Pattern_DrawItem(Object sender, DrawItemEventArgs e)
		{
			FillItem(sender, e);

			if (e.Index < 0) return;

			// Monochrome mode previews black on white; other modes use the point and alternate
			// colors. The modulo keeps the cast index within HatchStyle's values 0 to 52.
			Boolean _mono = m_fillMode == FillMode.Monochrome;
			var brush = new HatchBrush((HatchStyle)(e.Index % 53), _mono ? Color.Black : m_colPoint,
                                       _mono ? Color.White : m_colAltPoint);

            var _bounds = e.Bounds;
            // Shrinks the swatch by 3 pixels on each side so the frame stays inside the item.
            _bounds.Inflate(-3, -3);
			e.Graphics.FillRectangle(brush, _bounds);
			e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, _bounds);

			brush.Dispose();
		}

		/// <summary>
		/// Draws the given item from the effects list.
		///	</summary>
		/// <param name="sender">Originating object.</param>
		/// <param name="e">Descriptor of the event.</param>
		private void Effect_DrawItem(Object sender, DrawItemEventArgs e)
		{
			FillItem(sender, e);
			var stringFormat = new StringFormat { LineAlignment = StringAlignment.Center };
			// The enum item's name is used as the key into the string table, so each effect
			// appears as translated text.
			e.Graphics.DrawString(m_amb.GetStringFromTable(cbBorderEffect.Items[e.Index].ToString()), e.Font,
                                          SystemBrushes.WindowText, e.Bounds, stringFormat);
		}

		/// <summary>
		/// Draws the given item in the box.
		///	</summary>
		/// <param name="sender">Originating object.</param>
		/// <param name="e">Descriptor of the event.</param>
		private void FillItem(Object sender, DrawItemEventArgs e)
		{
            // Disabled lists get the control color, selected entries the translucent highlight,
            // and all others the window color.
            e.Graphics.FillRectangle(((Control)sender).Enabled
                                            ? ((e.State & DrawItemState.Selected) == 0
                                                ? SystemBrushes.Window
                                                : m_brHighlighted)
                                            : SystemBrushes.Control,
                                     e.Bounds);
		}

        #endregion

		private void cbGallery_SelectedValueChanged(Object sender, EventArgs e)
		{
			// Reverses the OnInit mapping: values 41 to 60 become galleries 1 to 20 (43 becomes
			// 3), and any other value is a command index whose command ID becomes the gallery.
			var idx = (int) cbGallery.SelectedItem;
			if (idx < 41 || idx > 60)
			{
				ICommandCollection contains = m_ch.Commands;
				enPoint = (DravoTec.WinForms.Gallery) contains.GetCommandFromIndex(idx).ID;
			}
			else enPoint = (DravoTec.WinForms.Gallery)(idx - 41 + 1);
			RefreshControls();
			RefreshFillControls();
		}

		private void cbStyle_SelectedValueChanged(Object sender, EventArgs e)
		{
			// The scheme list position is taken as the FillMode value.
			m_fillMode = (FillMode) cbScheme.SelectedIndex;
			RefreshFillControls();
		}

		private void BorderEffect_SelectionChanged(Object sender, EventArgs e)
		{
			// The effect changes the preview pen color, so the three lists that use GetLinePen are
			// redrawn.
			m_borderEffect = (BorderEffect) cbBorderEffect.SelectedIndex;
			cbMarkerShape.Invalidate();
			cbBorderWeight.Invalidate();
			cbBorderStyle.Invalidate();
			RefreshBorderState();
		}
        #region Color_Selection
        private void p_color_selection_changed(Object sender, EventArgs e)
        {
            // A negative SelectedId means a custom value read as ARGB from ItemNumber; otherwise
            // the palette color is used and the previous alpha is kept. Every list that previews
            // the point color is redrawn.
            m_colPoint = cbFillColor.SelectedId < 0
                             ? System.Drawing.Color.FromArgb(cbFillColor.ItemNumber)
                             : System.Drawing.Color.FromArgb((int)m_colPoint.A, m_amb.GetPaletteColor(cbFillColor.SelectedId));
            cbPattern.Invalidate();
            cbMarkerShape.Invalidate();
            cbBorderWeight.Invalidate();
            cbBorderStyle.Invalidate();
        }
		
		private void p_color_selection_changed2(Object sender, EventArgs e)
		{
            // The alternate color appears only in the pattern preview, so only that list is
            // redrawn.
            m_colAltPoint = cbAlternateColor.SelectedId < 0
                                ? System.Drawing.Color.FromArgb(cbAlternateColor.ItemNumber)
                                : System.Drawing.Color.FromArgb((int)m_colAltPoint.A, m_amb.GetPaletteColor(cbAlternateColor.SelectedId));
            cbPattern.Invalidate();
        }

		private void p_color_selection_changed3(Object sender, EventArgs e)
		{
            // The border color reaches the preview pens when no effect is set, so the marker,
            // weight and style lists are redrawn.
            m_colBorder = cbBorderColor.SelectedId < 0
                              ? System.Drawing.Color.FromArgb(cbBorderColor.ItemNumber)
                              : System.Drawing.Color.FromArgb((int)m_colBorder.A, m_amb.GetPaletteColor(cbBorderColor.SelectedId));
            cbMarkerShape.Invalidate();
            cbBorderWeight.Invalidate();
            cbBorderStyle.Invalidate();
		}
        #endregion
    }
}
