/*
 * Edits a chart's general settings on a tab page: axes style, stacking, smoothing, back and
 * plot-area colors, palette, and the 3D view with its rotation angles. Bind must run first to
 * store the chart. The child controls are built only the first time the page becomes visible, and
 * are then filled from the chart's current state. Reset copies the control state back onto the
 * chart and refreshes it. Rotation is set either with the two angle up-downs or by dragging a ball
 * on a picture: the drag maps the mouse point on a sphere to angles and pushes them into the
 * up-downs, whose change handlers recompute where the ball is drawn.
 */
using System;
using System.Globalization;
using System.Resources;
using System.Windows.Forms;
using System.Drawing;

using DravoTec.WinForms.Adornments;
using DravoTec.WinForms;

namespace DravoTec.WinForms.Internal.UI
{
    internal sealed class ChartSettingsPage : AxisTabPageBase
    {
        /// <summary>
        /// Resource set that the page's control texts and layout are looked up in; it is given at
        /// construction.
        /// </summary>
        private ResourceSet m_rsSettings;
        private Chart m_chart;
        private IAmbient m_ambient;
        private GroupBox group3D;
        private GroupBox groupEffects;
        private Label lbAxes;
        private CommandComboBox cbAxes;
        private Label lbStacked;
        private CommandComboBox cbStacked;
        private CheckBox checkCluster;
        private CheckBox check3D;
        private CheckBox checkRotated;
        private Label lbInsideColor;
        private Label lbBackColor;
        private Label lbPalette;
        private ComboBox cbPalette;
        private CommandDropDown cbBackColor;
        private CommandDropDown cbInsideColor;
        private PictureBox pictureRotate;

        private GroupBox groupColors;
        private Label lbXAngle;
        private NumericUpDown udXAngle;
        private Label lbYAngle;
        private NumericUpDown udYAngle;

        /// <summary>
        /// Radius in screen pixels of the imaginary sphere that both the drag mapping and the ball
        /// placement use.
        /// </summary>
        private int m_nRadiusClick;

        /// <summary>
        /// Current rotation angles in degrees, kept as signed values; the up-downs, the drag
        /// handler and Reset all read or write them.
        /// </summary>
        private int m_nAngleX, m_nAngleY;
        /// <summary>
        /// Side length of one ball sprite; the bitmap is read as two such squares side by side, so
        /// this equals the bitmap height.
        /// </summary>
        private int m_nBallsRadius;
        private Bitmap m_bmpRotateBalls;
        /// <summary>
        /// Center of the drawn ball inside pictureRotate; only CorrectYAngle sets it, and MouseDown
        /// hit-tests against it.
        /// </summary>
        Point m_rotationBallCenter;
        /// <summary>
        /// True while a drag that started on the ball is in progress.
        /// </summary>
        private bool m_fBallMouseDown;
        private CheckBox checkSmooth;

        public ChartSettingsPage(ResourceSet RSSettings)
        {
            m_rsSettings = RSSettings;
            m_rotationBallCenter = new Point();
        }

        /// <summary>
        ///  General Control
        /// </summary>
        public override void Bind(object oCtl, IUIObject uiClient, ControlFactory sink)
        {
            // The cast throws if the bound object is not a Chart; the same object also serves as
            // the ambient for strings and palette colors.
            m_chart = (Chart)oCtl;
            m_ambient = m_chart;
            this.Text = m_ambient.GetStringFromTable("General");
        }

		public override bool IsReady()
		{
			return true;	// always valid
		}

        protected override void OnVisibleChanged(EventArgs ev)
        {
            // Builds the controls lazily and only once, because after the first build Controls is
            // no longer empty.
            if (Visible && Controls.Count == 0)
                CreateCtl();
        }

        private void CreateCtl()
        {
            //Create subcontrols
            SuspendLayout();

            ResourceLookup rtTable = new ResourceLookup(m_rsSettings, typeof(ChartSettingsPage));

            CommandCollection commands = m_chart.Commands;


            // Reset casts the combo indexes directly to AxesStyle and Stacked, and InitControls
            // sets them from those values, so the item order must follow the enums.
            cbAxes = ControlFactory.CreateCommandCombo(rtTable, "cbAxes", commands, -1, 64, -1);
            lbAxes = ControlFactory.CreateLabel(rtTable, "lbAxes");

            cbStacked = ControlFactory.CreateCommandCombo(rtTable, "cbStacked", commands, -1, 61, -1);
            lbStacked = ControlFactory.CreateLabel(rtTable, "lbStacked");

            this.checkCluster = ControlFactory.CreateCheckBox(rtTable, "checkCluster");
            this.check3D = ControlFactory.CreateCheckBox(rtTable, "check3D");
            this.checkRotated = ControlFactory.CreateCheckBox(rtTable, "checkRotated");

            this.lbInsideColor = ControlFactory.CreateLabel(rtTable, "lbInsideColor");
            this.cbBackColor = ControlFactory.CreateColorPicker(rtTable, "cbBackColor", commands, 19, m_chart.BackColor.ToArgb());
            this.lbBackColor = ControlFactory.CreateLabel(rtTable, "lbBackColor");
            this.cbInsideColor = ControlFactory.CreateColorPicker(rtTable, "cbInsideColor", commands, 19, m_chart.PlotAreaColor.ToArgb());
            this.lbPalette = ControlFactory.CreateLabel(rtTable, "lbPalette");
            cbPalette = ControlFactory.CreatePaletteCombo(rtTable, "cbPalette");

            lbXAngle = ControlFactory.CreateLabel(rtTable, "lbXAngle");
            udXAngle = ControlFactory.CreateNumericUpDown(rtTable, "udXAngle");
            lbYAngle = ControlFactory.CreateLabel(rtTable, "lbYAngle");
            udYAngle = ControlFactory.CreateNumericUpDown(rtTable, "udYAngle");
            pictureRotate = ControlFactory.CreatePictureBox(rtTable, "pictureRotate");
            checkSmooth = ControlFactory.CreateCheckBox(rtTable, "checkSmooth");

            // Ranges are ±90 for X and ±180 for Y, in 5-degree steps; assigning a Value outside a
            // range throws, so angles are handed over in signed form.
            udXAngle.Increment = 5;
            udXAngle.Maximum = 90;
            udXAngle.Minimum = -90;
            udYAngle.Increment = 5;
            udYAngle.Maximum = 180;
            udYAngle.Minimum = -180;

            // Magenta pixels become transparent in both bitmaps.
            pictureRotate.Image  = Chart.GetResourceBitmap("Rotate.png", true);
            ((Bitmap)pictureRotate.Image).MakeTransparent(Color.Magenta);
            m_bmpRotateBalls = (Bitmap)Chart.GetResourceBitmap("RotateBalls.png", true);
            m_bmpRotateBalls.MakeTransparent(Color.Magenta);
            m_nBallsRadius = m_bmpRotateBalls.Height;
            pictureRotate.SizeMode = PictureBoxSizeMode.StretchImage;
            
            // A radius of 55 logical units, scaled to screen pixels.
            m_nRadiusClick = ScaleInfoBase.LogicalToScreen(55);


            groupEffects = ControlFactory.CreateGroupBox(rtTable, "groupEffects",
                    new Control[]{
                                     this.cbAxes,
                                     this.lbAxes,
                                     this.cbStacked,
                                     this.lbStacked,                                                                       
                                     this.checkSmooth
                    });

            groupColors = ControlFactory.CreateGroupBox(rtTable, "groupColors",
                    new Control[]{
                                     this.lbBackColor,
                                     this.cbBackColor,
                                     this.lbInsideColor,
                                     this.cbInsideColor,                                                                       
                                     this.lbPalette,
                                     this.cbPalette
                    });

            group3D = ControlFactory.CreateGroupBox(rtTable, "group3D",
                    new Control[]{
                                     this.checkCluster,
                                     this.check3D,
                                     this.checkRotated,
                                     this.lbXAngle,
                                     this.udXAngle,
                                     this.lbYAngle,
                                     this.udYAngle,

                                     this.pictureRotate
                    }
                                 );

            // Owner drawing lets cbPalette_DrawItem paint each entry as a palette sample.
            cbPalette.DrawMode = DrawMode.OwnerDrawFixed;
            cbPalette.DrawItem += new DrawItemEventHandler(cbPalette_DrawItem);

            this.udXAngle.ValueChanged += new EventHandler(udXAngle_ValueChanged);
            // LostFocus runs the same handler, so the angle fields and the ball are refreshed
            // again when focus leaves an up-down.
            this.udXAngle.LostFocus += new EventHandler(udXAngle_ValueChanged);
            this.udYAngle.ValueChanged += new EventHandler(udYAngle_ValueChanged);
            this.udYAngle.LostFocus += new EventHandler(udYAngle_ValueChanged);

            this.pictureRotate.MouseDown += new MouseEventHandler(m_CircleControl_MouseDown);
            this.pictureRotate.MouseUp += new MouseEventHandler(m_CircleControl_MouseUp);
            this.pictureRotate.MouseMove += new MouseEventHandler(m_CircleControl_MouseMove);
            this.pictureRotate.Paint += new PaintEventHandler(pictureRotate_Paint);

            this.check3D.CheckedChanged += new EventHandler(check3D_CheckedChanged);
            // Both checkboxes share one handler because each one changes which rotation controls
            // are enabled.
            this.checkRotated.CheckedChanged += new EventHandler(check3D_CheckedChanged);

            Controls.AddRange(new Control[]{this.groupColors, this.groupEffects, group3D});
            Size = new Size(376, 222);
            TabIndex=0;

            // The handlers are wired before InitControls, so setting the up-down values there
            // already moves the ball.
            InitControls();

            ResumeLayout(false);
        }

        /// <summary>
        /// Writes the page's state to the chart in one pass, then repaints axes and view. An
        /// unchanged stacking value, an indeterminate smooth box and any list with no selection
        /// (-1) leave the chart's setting as it is.
        /// </summary>
        public override void Reset()
        {
            bool b3d = check3D.Checked;
            Stacked si = (Stacked)cbStacked.SelectedIndex;

            if (si != m_chart.AllSeries.Stacked)
                m_chart.AllSeries.Stacked = si;

            m_chart.AxesStyle = (AxesStyle)cbAxes.SelectedIndex;

            Attributes3D _attrs = m_chart.View3D;
            _attrs.Cluster = this.checkCluster.Checked;
            // Angles come from the fields, not the up-downs; the ValueChanged handlers and the
            // drag keep the two in step.
            _attrs.AngleX = this.m_nAngleX;
            _attrs.AngleY = this.m_nAngleY;
            _attrs.Rotated = this.checkRotated.Checked;
            _attrs.Enabled = b3d;

            if (checkSmooth.CheckState != CheckState.Indeterminate)
                m_chart.Antialiasing = checkSmooth.Checked;

            int i;
            i = this.cbPalette.SelectedIndex;
            if (i != -1)
                m_chart.Palette = ((IContainerX)m_chart).PaletteNames[this.cbPalette.SelectedIndex];

            // SelectedId is a palette color ID, which the ambient turns into a Color.
            i = cbBackColor.SelectedId;
            if (i != -1)
                m_chart.BackColor = m_ambient.GetPaletteColor(i);

            i = cbInsideColor.SelectedId;
            if (i != -1)
                m_chart.PlotAreaColor  = m_ambient.GetPaletteColor(i);

            m_chart.Refresh(RepaintFlags.AxesAndView);
        }

        private void InitControls()
        {
            // Cluster can be toggled only when the gallery type neither forces nor forbids
            // clustering.
            this.checkCluster.Enabled = (m_chart.AllSeries.TypeProp & (GalleryProp.MustCluster|GalleryProp.NoCluster)) == 0;

            Attributes3D _attrs = m_chart.View3D;

            this.check3D.Checked = _attrs.Enabled;
            this.checkCluster.Checked = _attrs.Cluster;
            this.checkRotated.Checked = _attrs.Rotated;
            this.m_nAngleX = _attrs.AngleX;
            this.m_nAngleY = _attrs.AngleY;
            cbStacked.SelectedIndex = (int)m_chart.AllSeries.Stacked;
            cbAxes.SelectedIndex = (int) m_chart.AxesStyle;
            this.checkSmooth.Checked = m_chart.Antialiasing;

            // Stored angles may be above 180; subtracting 360 gives the signed form the up-downs
            // use, so 350 becomes -10.
            if (this.m_nAngleX > 180)
                this.m_nAngleX -= 360;
            if (this.m_nAngleY > 180)
                this.m_nAngleY -= 360;

            this.udXAngle.Value = this.m_nAngleX;
            this.udYAngle.Value = this.m_nAngleY;
            // Setting an up-down to the value it already has raises no ValueChanged, so the ball
            // position is computed explicitly here as well.
            CorrectYAngle();

            ComboBox.ObjectCollection colPalettes = cbPalette.Items;
            string[] paletteNames = ((IContainerX)m_chart).PaletteNames;
            string strPalette = m_chart.Palette;

            if (paletteNames == null)
                cbPalette.Enabled = false;
            else
            {
                foreach(string str in paletteNames)
                {
                    // Only the part after the last dot is shown, so "A.B" appears as "B". Items
                    // are added in PaletteNames order, so a combo index is also an index into
                    // PaletteNames, which Reset and cbPalette_DrawItem rely on. Selection matches
                    // on the full name.
                    int nIndexDot = str.LastIndexOf('.');
                    string strReal;
                    if (nIndexDot != -1)
                        strReal = str.Substring(nIndexDot+1);
                    else
                        strReal = str;
                    int nIndex = colPalettes.Add(strReal);
                    //find palette
                    if (str == strPalette)
                        cbPalette.SelectedIndex = nIndex;
                }
            }

            EnableCtls();
        }

        /// <summary>
        /// 3D needs View3D changes allowed and a gallery type without No3D. Rotation needs Rotate
        /// allowed and neither No3D nor No3DView. The Rotated box also needs 3D checked, and the
        /// ball picture and angle up-downs need all of these plus Rotated checked.
        /// </summary>
        private void EnableCtls()
        {
            bool b3D = this.check3D.Checked;
            this.check3D.Enabled = m_chart.AllowAny(AllowChanges.View3D) && ((m_chart.AllSeries.TypeProp & GalleryProp.No3D) == 0);
            bool bCanRotate;
            if (m_chart.AllowAny(AllowChanges.Rotate))
                bCanRotate = (m_chart.AllSeries.TypeProp & (GalleryProp.No3D|GalleryProp.No3DView)) == 0;
            else
                bCanRotate = false;
            this.checkRotated.Enabled = b3D && bCanRotate;

            bool bRotate = bCanRotate && b3D && checkRotated.Checked;
            pictureRotate.Enabled = bRotate;
            udXAngle.Enabled = bRotate;
            udYAngle.Enabled = bRotate;
        }

        private void cbPalette_DrawItem(object sender, DrawItemEventArgs e)
        {   
            // Index -1 is the edit area with no selected item, where the chart's current palette
            // is drawn.
            string str = (e.Index < 0) ? m_chart.Palette : ((IContainerX)m_chart).PaletteNames[e.Index];

            if (str != null)
                ChartUtil.DrawPaletteItem(e.Graphics, e.Bounds, str, (e.State & DrawItemState.Selected) != 0);
		}

        private void udXAngle_ValueChanged(object sender, EventArgs e)
        {
            // Convert rounds the decimal Value to an integer, which lies within the up-down range.
            this.m_nAngleX = Convert.ToInt16(this.udXAngle.Value, CultureInfo.CurrentCulture);
            CorrectYAngle();
            this.pictureRotate.Invalidate();
        }

        private void udYAngle_ValueChanged(object sender, EventArgs e)
        {
            this.m_nAngleY = Convert.ToInt16(this.udYAngle.Value, CultureInfo.CurrentCulture);
            CorrectYAngle();
            this.pictureRotate.Invalidate();
        }

        private void check3D_CheckedChanged(object sender, EventArgs e)
        {
            EnableCtls();
        }



        /// <summary>
        /// A drag starts only when the press lands in the ball's square, m_nBallsRadius wide and
        /// centered on m_rotationBallCenter. Capturing the mouse keeps moves coming when the
        /// pointer leaves the picture; if that raises a SecurityException, the drag continues
        /// without capture.
        /// </summary>
        private void m_CircleControl_MouseDown(object sender, MouseEventArgs mouseEventArgs)
        {
            Rectangle rcBall = new Rectangle (m_rotationBallCenter.X - m_nBallsRadius / 2,
                                             m_rotationBallCenter.Y - m_nBallsRadius / 2, 
                                             m_nBallsRadius,
                                             m_nBallsRadius);
            if ( rcBall.Contains( mouseEventArgs.X, mouseEventArgs.Y ))
            {
                m_fBallMouseDown = true;
                try
                {
                    this.pictureRotate.Capture = true;
                }
                catch (System.Security.SecurityException) {}
            }
        }


        private void m_CircleControl_MouseUp(object sender, MouseEventArgs mouseEventArgs )
        {
            // Cleared on every release, whether or not a drag was running.
            m_fBallMouseDown = false;
            try
            {
                this.pictureRotate.Capture = false;
            }
            catch (System.Security.SecurityException) {}
        }


        /// <summary>
        /// Treats the point as lying on the front of a sphere of radius m_nRadiusClick centered in
        /// the picture; points outside that circle are ignored.
        /// </summary>
        private void m_CircleControl_MouseMove(object sender, MouseEventArgs mouseEventArgs )
        {
            if (!m_fBallMouseDown)
                return;

            int nW2 = this.pictureRotate.Width / 2;
            int nH2 = this.pictureRotate.Height / 2;
            double nDeltaX = mouseEventArgs.X - nW2;
            // Screen Y grows downward, so it is flipped to make up positive.
            double nDeltaY = nH2 - mouseEventArgs.Y;

            double nDeltaXSqr = nDeltaX * nDeltaX;
            double nDeltaYSqr = nDeltaY * nDeltaY;
            double nClickRadiusSqr = m_nRadiusClick * m_nRadiusClick;

            if ( (nDeltaXSqr + nDeltaYSqr) > nClickRadiusSqr )
                return;

            // xa is the sphere's depth toward the viewer at this point.
            double xa = System.Math.Sqrt(nClickRadiusSqr - nDeltaXSqr - nDeltaYSqr);
            double xaSqr = xa * xa;
            double xyDist = System.Math.Sqrt(xaSqr + nDeltaYSqr);
            double xzDist = System.Math.Sqrt(xaSqr + nDeltaXSqr);

            // At the center dx=dy=0, so xa=R; acos(1)=0 gives AngleX 0, and asin(1)=90 gives
            // AngleY 90-90=0. At the right edge dx=R and xa=0, so xyDist=0 forces AngleX to 0, and
            // asin(0)=0 gives AngleY 90. Zero distances are special-cased to avoid dividing by
            // zero.
            if (xyDist == 0)
                m_nAngleX = 0;
            else
            {
                double AngleXR = System.Math.Acos(xa / xyDist);
                m_nAngleX = (int)System.Math.Round ( GeometryMath.RadiansToDegrees(AngleXR) );
            }

            if (xzDist == 0)
                m_nAngleY = 0;
            else
            {
                double AngleYR = System.Math.Asin(xa / xzDist);
                m_nAngleY = 90 - (int)System.Math.Round ( GeometryMath.RadiansToDegrees(AngleYR) );
            }

            // Holding Shift mirrors Y into the back hemisphere (90 to 180), so views beyond 90
            // degrees can be reached.
            bool fInvertY = (System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Shift) !=0;
            if (fInvertY)
                m_nAngleY = 180 - m_nAngleY;

            // The quadrant gives the signs: below center makes X negative, and left of center
            // makes Y negative.
            if (nDeltaY < 0)
                m_nAngleX = -m_nAngleX;
            if (nDeltaX < 0)
                m_nAngleY = -m_nAngleY;

            if (m_nAngleX > 180)
                m_nAngleX -= 360;
            if (m_nAngleY > 180)
                m_nAngleY -= 360;

            // Both fields are set before the first assignment, so each ValueChanged handler
            // re-reads consistent angles. X stays within ±90 and Y within ±180, inside the up-down
            // ranges.
            this.udXAngle.Value = this.m_nAngleX;
            this.udYAngle.Value = this.m_nAngleY;
        }

        private void pictureRotate_Paint(object sender, PaintEventArgs paintEventArgs)
        {
            // Nothing is drawn while the rotation controls are disabled, so the ball disappears
            // with them.
            if ( !pictureRotate.Enabled )
                return;

            Rectangle rc;
            // Beyond ±90 degrees of Y, the second sprite (to the right in the bitmap) is drawn;
            // otherwise the first.
            if (m_nAngleY > 90 || m_nAngleY < -90)
                rc = new Rectangle ( m_nBallsRadius, 0, m_nBallsRadius, m_nBallsRadius );
            else
                rc = new Rectangle ( 0, 0, m_nBallsRadius, m_nBallsRadius );

            paintEventArgs.Graphics.DrawImage(m_bmpRotateBalls, m_rotationBallCenter.X - m_nBallsRadius/2, m_rotationBallCenter.Y - m_nBallsRadius/2, 
                rc, System.Drawing.GraphicsUnit.Pixel );
        }

        /// <summary>
        /// Inverse of the drag mapping: projects the sphere point for the current angles onto the
        /// picture and stores it as the ball center. With X=0 and Y=0, cosY=cos(90°)≈0, so both
        /// offsets are about 0 and the ball sits at the center. With X=0 and Y=90, cosY=1 and the
        /// divisor is 1, giving an x offset of R and a y offset of 0, the right edge, which matches
        /// the drag trace.
        /// </summary>
        private void CorrectYAngle()
        {
            int nRadiusXY = m_nRadiusClick;
            double _nAngleXR = GeometryMath.DegreesToRadians(m_nAngleX);
            double nSinX = System.Math.Sin(_nAngleXR);
            double nCosX = System.Math.Cos(_nAngleXR);
            double _nAngleYR = GeometryMath.DegreesToRadians(90-this.m_nAngleY);
            double nCosY = System.Math.Cos(_nAngleYR);

            double nRadiusSqr = nRadiusXY * nRadiusXY;
            double nDivisor = 1-nSinX*nSinX*nCosY*nCosY;
            double nXRadiusSqr;
            // The divisor is zero only when sin²X·cos²Y is 1, at X and Y of ±90; the full radius
            // is used then.
            if (nDivisor == 0)
                nXRadiusSqr = nRadiusSqr;
            else
                nXRadiusSqr = System.Math.Abs( nRadiusSqr * nCosY*nCosY * nCosX*nCosX / nDivisor );
            double nYRadiusSqr = System.Math.Abs( (nRadiusSqr-nXRadiusSqr) * nSinX*nSinX );

            int nDeltaX = (int)System.Math.Sqrt(nXRadiusSqr);
            int nDeltaY = (int)System.Math.Sqrt(nYRadiusSqr);
            // Negative Y puts the ball left of center, and negative X puts it below.
            if (m_nAngleY < 0)
                nDeltaX = -nDeltaX;
            if (m_nAngleX < 0)
                nDeltaY = -nDeltaY;
            
            int nW2 = this.pictureRotate.Width / 2;
            int nH2 =this.pictureRotate.Height / 2;
            this.m_rotationBallCenter.X = nW2 + nDeltaX;
            
            // Screen Y grows downward, so the vertical offset is subtracted.
            this.m_rotationBallCenter.Y = nH2 - nDeltaY;
        }
    }
}
