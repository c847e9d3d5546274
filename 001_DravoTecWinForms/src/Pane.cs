/*
 * Manages one horizontal band of a chart's plot area: its vertical axes, an optional title,
 * background color and adornment, and the pixel offsets that place the band inside the chart
 * rectangle. Layout runs in a fixed order. CalculateSize caches the title-plus-separation
 * thickness in m_outerVerticalAxisMargin, then ComputeOffsets uses that margin to set
 * m_offsetFromMin and m_offsetFromMax. GetContentRectangle and GetTitleRect then turn those
 * offsets into rectangles, which painting and hit testing depend on. Property setters request a
 * repaint through the shared ambient, and Serialize both saves and loads the same fields through
 * one persist object.
 */
namespace DravoTec.WinForms {
  using System;
  using System.Drawing;

  ///<summary>
  /// Represents a group of axes that share the same plot surface
  /// within the window area of the Chart control.
  ///</summary>
  [System.ComponentModel.TypeConverter(typeof(Internal.InstanceDescriptorConverter))]
  public class Pane : MarshalByRefObject, Internal.IRequiresAmbient, Internal.IRequiresIndex, Internal.IPersistable, Internal.IUIObject, System.IDisposable {
    const int c_iScrollSepV = 15;
    const int c_iScrollSepH = 4;

    /// <summary>
    /// Host that supplies repainting, colors, commands and scale info; it stays null until
    /// SetAmbient when the pane is built by a public constructor. The Repaint helpers tolerate
    /// null, but the command handlers and BoundingRectangle need it set.
    /// </summary>
    Internal.IAmbient m_ambient;
    /// <summary>
    /// Resolved against the ambient on each read; IsFromAmbient tells whether an explicit color was
    /// stored.
    /// </summary>
    Internal.AmbientColor m_backColor;
    /// <summary>
    /// Null means the pane has no title, so CalculateSize adds no title height and hit testing
    /// skips the title; the Title getter creates it lazily.
    /// </summary>
    Title m_title;
    /// <summary>
    /// Pixel amounts trimmed from the chart rectangle's edges by GetContentRectangle; set by
    /// ComputeOffsets and zeroed by ResetOffsets.
    /// </summary>
    int m_offsetFromMin;
    int m_offsetFromMax;
    /// <summary>
    /// Relative weight of this pane when the available length is split; defaults to 1 and is not
    /// validated.
    /// </summary>
    double m_proportion;
    /// <summary>
    /// Negative (the -1 default) makes CalculateSize use its built-in gap instead of this value.
    /// </summary>
    int m_separation;
    /// <summary>
    /// Thickness of the title band, cached by CalculateSize (-1 before the first call) and read by
    /// ComputeOffsets and GetTitleRect.
    /// </summary>
    int m_outerVerticalAxisMargin;
    AxisYCollection m_axes;
    Internal.IAdornment m_background;
    /// <summary>
    /// -1 until assigned, yet Serialize uses 0 as the default, so an unassigned index is still
    /// written out.
    /// </summary>
    int m_index;
    bool m_bVisible;

    ///<summary>Initializes a new instance of the Pane class.</summary>
    public Pane()
      : this(null) {
    }

    ///<summary>Initializes a new instance of the Pane class with the given index.</summary>
    ///<param name="index">Index of this pane.</param>
    public Pane(int index)
      : this(null) {
      // Set after the chained constructor so it overrides the -1 that constructor assigns.
      m_index = index;
    }

    /// <summary>
    /// Every constructor ends up here, so these are the defaults for all panes; ambient may be null
    /// and is supplied later through SetAmbient.
    /// </summary>
    internal Pane(Internal.IAmbient ambient) {
      m_ambient = ambient;

      m_index = -1;
      m_separation = -1;
      m_proportion = 1;
      m_outerVerticalAxisMargin = -1;
      // The axis collection is given both the ambient and its owning pane, so axes can reach back
      // to this pane.
      m_axes = new AxisYCollection(ambient, this);
      m_backColor = new Internal.AmbientColor(Internal.ElementColor.Pane);
      m_bVisible = true;
    }

    /// <summary>
    /// Pushes the new ambient down to the axes and the title so their colors and repaints use the
    /// same host; the title's default alignment is reset to Near, matching what the lazy Title
    /// getter sets.
    /// </summary>
    void Internal.IRequiresAmbient.SetAmbient(Internal.IAmbient ambient) {
      m_ambient = ambient;

      Internal.AmbientUtils.SetAmbient(m_axes, ambient);
      Internal.AmbientUtils.SetAmbient(m_title, ambient);
      if (m_title != null) {
        m_title.AlignmentDefault = StringAlignment.Near;
      }
    }

    void DravoTec.WinForms.Internal.IRequiresIndex.SetIndex(int index) {
      m_index = index;
    }

    /// <summary>
    /// One routine serves saving and loading: each Serialize call with ref either writes the field
    /// or reads it back, and the third argument is the default value. Colors and the title are
    /// handled only when the FileContents flags include them.
    /// </summary>
    void Internal.IPersistable.Serialize(bool saving, Internal.IPersistBase persist) {
      FileContents fileContents = (FileContents)persist.FileContents;

      persist.Serialize("Index", ref m_index, 0);
      persist.Serialize("Proportion", ref m_proportion, 1);
      persist.Serialize("Separation", ref m_separation, -1);
      if ((fileContents & FileContents.ColorsAndStyles) != 0) {
        m_backColor.Serialize("BackColor", persist);
        m_background = (Internal.IAdornment)persist.Serialize("InsideBackground", m_background, null, Internal.ObjFlags.OriginalClassAttributes);
      }

      // The axes are passed with NonNull and SerializePropertiesOnly flags and the returned object
      // replaces m_axes.
      m_axes = (AxisYCollection)persist.Serialize("Axes", m_axes, "AxisYCollection", Internal.ObjFlags.NonNull | Internal.ObjFlags.SerializePropertiesOnly);
      if ((fileContents & FileContents.Titles) != 0) {
        m_title = (Title)persist.Serialize("Title", m_title, "Title");
      }

      persist.Serialize("Visible", ref m_bVisible, true);
    }

    /// <summary>
    /// The title is disposed only if it was ever created or loaded.
    /// </summary>
    void System.IDisposable.Dispose() {
      m_axes.Dispose();
      if (m_title != null) {
        ((IDisposable)m_title).Dispose();
      }
    }

    /// <summary>
    /// The parameterless form asks for a Layout repaint; both forms do nothing while no ambient is
    /// attached.
    /// </summary>
    void Repaint() {
      if (m_ambient != null) {
        m_ambient.Repaint(Internal.RepaintFlags.Layout);
      }
    }

    void Repaint(Internal.RepaintFlags repaintFlags) {
      if (m_ambient != null) {
        m_ambient.Repaint(repaintFlags);
      }
    }

    /// <summary>
    /// Returns the outer margin and caches it for ComputeOffsets and GetTitleRect. Examples: a
    /// title 20 high with Separation -1 gives 24; with Separation 6 it gives 26. With no title and
    /// Separation -1, a vertical chart gives 15 and a horizontal chart gives 0.
    /// </summary>
    internal int CalculateSize(Internal.IGraphicsEx gx, bool bHorizontal) {
      int width = 0;

      if (m_title != null) {
        width = m_title.GetTitleHeight(gx);
      }

      if (width > 0) {
        if (m_separation >= 0) {
          width += m_separation;
        }
        else {
          width += 4;
        }
      }
      else {
        if (m_separation >= 0) {
          width += m_separation;
        }
        else if (!bHorizontal) {
          width += 15;
        }
      }

      m_outerVerticalAxisMargin = width;
      return m_outerVerticalAxisMargin;
    }

    /// <summary>
    /// Hidden panes skip scale calculation and leave rcChart as passed; otherwise the axes may
    /// adjust rcChart through the ref parameter.
    /// </summary>
    internal void PaintYAxes(Internal.ScaleInfoBase scaleInfoBase, Internal.IGraphicsEx gx, Internal.RepaintFlags repaintFlags, ref Rectangle rcChart) {
      if (!m_bVisible) {
        return;
      }

      m_axes.GetScaleInfo(scaleInfoBase, gx, repaintFlags, ref rcChart);
    }

    /// <summary>
    /// Each axis is drawn with this pane's offsets, so it stays within the pane's band.
    /// </summary>
    internal void PaintAxes(Internal.ScaleInfoBase scaleInfoBase, Internal.IGraphicsEx gx, int seriesCount, int index) {
      if (!m_bVisible) {
        return;
      }

      foreach (Axis axis in m_axes) {
        axis.DrawAxis(scaleInfoBase, gx, seriesCount, index, m_offsetFromMin, m_offsetFromMax);
      }

    }

    /// <summary>
    /// Returns None for hidden panes. The title is drawn only in the Before pass, and the axes
    /// return the flags that are still left to paint.
    /// </summary>
    internal Internal.AxisPaint ComputeAxisPaint(MarkHitDetector painter, Rectangle[] rectangleArray, Internal.AxisPaint flagsToPaint) {
      if (m_bVisible == false) {
        return Internal.AxisPaint.None;
      }

      if (((flagsToPaint & Internal.AxisPaint.Before) != 0)) {
        DrawTitle(painter);
      }

      flagsToPaint = m_axes.DrawPart1(painter, rectangleArray, flagsToPaint);
      return flagsToPaint;
    }

    /// <summary>
    /// The 3D path builds wall cuboids and ignores the background argument. The flat path fills
    /// with the adornment. Axes are drawn last so they sit on top of the background.
    /// </summary>
    internal void PaintPane(MarkHitDetector painter, Internal.IAdornment background, bool bDrawAxes) {
      if (m_bVisible == false) {
        return;
      }

      if (painter.IsFlag(Internal.AttributesFlags.Show3D)) {
        DrawBackgroundOfAxes(painter);
      }
      else {
        // Draw background using IAdornment.
        DrawBackgroundOfAxes(painter, background);
      }

      // Draw axes with axis pen.
      if (bDrawAxes) {
        m_axes.DrawPart2(painter);
      }
    }

    /// <summary>
    /// Flat background and frame. Monochrome forces a transparent fill, and the pane's own
    /// Background replaces the adornment passed in. Filling happens only when there is a visible
    /// color or an adornment and bit value 2 of m_wPaintBar is set. CurrentObject is set around the
    /// fill so the drawing is attributed to this pane.
    /// </summary>
    void DrawBackgroundOfAxes(Internal.PaintMarkBase painter, Internal.IAdornment background) {
      Color backColor;
      Color lineColor;
      bool bBackgroundDrawn;
      Rectangle r;
      Axis axis;
      bool bDrawAxesY, bDrawAxesX, bDrawMirrorAxesY, bDrawMirrorAxesX;
      Internal.UsedMargins usedMarginsAxesX = default(Internal.UsedMargins);
      Internal.UsedMargins usedMirrorAxesX = default(Internal.UsedMargins);
      Internal.UsedMargins usedMarginsAxesY = default(Internal.UsedMargins);
      Internal.UsedMargins usedMirrorAxesY = default(Internal.UsedMargins);

      backColor = (painter.IsStyle(ChartStyles.Monochrome) ? Color.Transparent : BackColor);
      if (Background != null) {
        background = m_background;
      }

      bBackgroundDrawn = (backColor != Color.Transparent) || (background != null);
      r = GetContentRectangle(painter.m_scaleInfo);

      if (bBackgroundDrawn && (((int)painter.m_wPaintBar & 2) != 0)) {
        painter.m_gx.CurrentObject = this;
        ChartUtil.DrawBackground(painter.m_gx, ref r, background, backColor);
        painter.m_gx.CurrentObject = null;
      }

      // None stops after the fill. Frame3D in color draws a window-frame edge and stops. Frame3D
      // in monochrome falls through to the flat lines like FlatFrame. Unlisted styles stop.
      switch (painter.m_axesStyle) {
      case AxesStyle.None:
        return;
      case AxesStyle.Frame3D:
        if (!painter.IsStyle(ChartStyles.Monochrome)) {
          // The rectangle grows by one pixel so the frame edge covers the right and bottom lines
          // of the content area.
          r.Width += 1;
          r.Height += 1;
          Color frameColor = BackColor;
          // A fully transparent pane color (alpha 0) falls back to the ambient FrameIn color for
          // the frame.
          if (frameColor.A == 0) {
            frameColor = ((Internal.IAmbientDisplay)Ambient).GetElementColor(Internal.ElementColor.FrameIn);
          }

          Internal.SimpleBorderCore.DrawEdge(painter.m_gx, ref r, Internal.BorderCoreType.WindowFrame, Internal.BorderCoreFlag.All, frameColor, false);
          return;
        }

        break;
      case AxesStyle.Math:
      case AxesStyle.FlatFrame:
        break;
      default:
        return;
      }

      // FlatFrame and monochrome Frame3D draw all four sides. Math draws only the sides whose
      // margins are marked used in the scale info.
      if (painter.m_axesStyle != AxesStyle.Math) {
        bDrawAxesY = true;
        bDrawMirrorAxesY = true;
        bDrawAxesX = true;
        bDrawMirrorAxesX = true;
      }
      else {
        // A horizontal chart swaps roles: the Y axis runs along the bottom (mirror at top) and the
        // X axis along the left (mirror at right).
        if (painter.m_scaleInfo.m_bHorizontal) {
          usedMarginsAxesY = Internal.UsedMargins.Bottom;
          usedMirrorAxesY = Internal.UsedMargins.Top;
          usedMarginsAxesX = Internal.UsedMargins.Left;
          usedMirrorAxesX = Internal.UsedMargins.Right;
        }
        else {
          usedMarginsAxesY = Internal.UsedMargins.Left;
          usedMirrorAxesY = Internal.UsedMargins.Right;
          usedMarginsAxesX = Internal.UsedMargins.Bottom;
          usedMirrorAxesX = Internal.UsedMargins.Top;
        }

        bDrawAxesY = (painter.m_scaleInfo.m_usedMargins & usedMarginsAxesY) != 0;
        bDrawMirrorAxesY = (painter.m_scaleInfo.m_usedMargins & usedMirrorAxesY) != 0;
        bDrawAxesX = (painter.m_scaleInfo.m_usedMargins & usedMarginsAxesX) != 0;
        bDrawMirrorAxesX = (painter.m_scaleInfo.m_usedMargins & usedMirrorAxesX) != 0;
      }

      lineColor = (painter.IsStyle(ChartStyles.Monochrome) ? Color.Black : Color.Empty);

      axis = painter.m_axisY;
      using (System.Drawing.Pen linePen = axis.Line.CreatePen(lineColor)) {
        if (bDrawAxesY) {
          // An inverted axis draws the same segment with its endpoints swapped, reversing the line
          // direction.
          if ((axis.Style & AxisStyles.Inverted) == 0) {
            painter.m_gx.DrawLine(linePen, r.Left, r.Bottom, r.Left, r.Top);
          }
          else {
            painter.m_gx.DrawLine(linePen, r.Left, r.Top, r.Left, r.Bottom);
          }
        }

        if (bDrawMirrorAxesY) {
          if ((axis.Style & AxisStyles.Inverted) == 0) {
            painter.m_gx.DrawLine(linePen, r.Right, r.Bottom, r.Right, r.Top);
          }
          else {
            painter.m_gx.DrawLine(linePen, r.Right, r.Top, r.Right, r.Bottom);
          }
        }
      }

      // now sides
      axis = painter.m_axisX;
      // Top and bottom edges use the X axis line style; inversion again only swaps the endpoints.
      using (System.Drawing.Pen linePen = axis.Line.CreatePen(lineColor)) {
        if (bDrawMirrorAxesX) {
          if ((axis.Style & AxisStyles.Inverted) == 0) {
            painter.m_gx.DrawLine(linePen, r.Left, r.Top, r.Right, r.Top);
          }
          else {
            painter.m_gx.DrawLine(linePen, r.Right, r.Top, r.Left, r.Top);
          }
        }

        if (bDrawAxesX) {
          if ((axis.Style & AxisStyles.Inverted) == 0) {
            painter.m_gx.DrawLine(linePen, r.Left, r.Bottom, r.Right, r.Bottom);
          }
          else {
            painter.m_gx.DrawLine(linePen, r.Right, r.Bottom, r.Left, r.Bottom);
          }
        }
      }
    }

    /// <summary>
    /// 3D background. Math draws three lines through the 3D engine: the wall edge, the floor front
    /// edge and the depth edge along the floor. Frame3D and FlatFrame build solid wall and floor
    /// cuboids. Any other style draws nothing.
    /// </summary>
    void DrawBackgroundOfAxes(Internal.PaintMarkBase painter) {
      DravoTec.WinForms.Internal.ScaleInfoBase scaleInfo;
      bool bHasFloor;
      Color backColor;
      Axis axis;
      System.Drawing.Pen linePen;
      int wallWidth;
      Rectangle rc;
      bool bDisposeLinePen;
      bool bScroll;
      int maxWidth, maxHeight;
      Internal.Point3D ptLow = default(Internal.Point3D);
      Internal.Point3D ptHigh = default(Internal.Point3D);
      scaleInfo = painter.m_scaleInfo;
      bHasFloor = scaleInfo.HasFloor;

      backColor = (painter.IsStyle(ChartStyles.Monochrome) ? Color.Transparent : BackColor);

      // The wall thickness is stored in logical units and converted to pixels here.
      wallWidth = painter.m_scaleInfo.LogicalToPhysical(scaleInfo.m_wallWidth);
      rc = GetContentRectangle(scaleInfo);
      painter.m_gx.CurrentObject = null;

      switch (painter.m_axesStyle) {
      case AxesStyle.Frame3D:
      case AxesStyle.FlatFrame:
        break;
      case AxesStyle.Math:
        backColor = (painter.IsStyle(ChartStyles.Monochrome) ? Color.Black : Color.Empty);

        axis = painter.m_axisX;
        linePen = axis.Line.CreatePen(backColor);
        painter.m_engine3D.DrawLine(painter.m_gx, linePen, scaleInfo.m_xWall, rc.Y - 1, 0, scaleInfo.m_xWall, rc.Bottom, 0);
        linePen.Dispose();

        axis = painter.m_axisY;
        linePen = axis.Line.CreatePen(backColor);
        painter.m_engine3D.DrawLine(painter.m_gx, linePen, rc.Left, rc.Bottom, 0, rc.Right + 1, rc.Bottom, 0);
        painter.m_engine3D.DrawLine(painter.m_gx, linePen, scaleInfo.m_xWall, rc.Bottom, 0, scaleInfo.m_xWall, rc.Bottom, scaleInfo.m_zMax);
        linePen.Dispose();
        return;
      default:
        return;
      }

      // In color mode a fully transparent pane color falls back to FrameIn for the walls. In
      // monochrome the fill stays transparent.
      if (!painter.IsStyle(ChartStyles.Monochrome) && backColor.A == 0) {
        backColor = ((Internal.IAmbientDisplay)Ambient).GetElementColor(Internal.ElementColor.FrameIn);
      }

      // We use background color as wall color.
      linePen = painter.CreateBorderPen(backColor, BorderEffect.Opposite, out bDisposeLinePen);
      System.Drawing.Brush wallBrush = new SolidBrush(backColor);
      painter.m_engine3D.SelectColor(painter.m_gx, wallBrush, backColor, BorderEffect.None);

      // Scrolling counts only when scroll bars are shown and scrolling is allowed.
      if (scaleInfo.IsStyle(ChartStyles.ScrollBars)) {
        bScroll = scaleInfo.IsStyle(ChartStyles.AllowScroll);
      }
      else {
        bScroll = false;
      }

      // An auto-scrolling axis needs at least 8 pixels of wall: a wallWidth of 5 becomes 8, while
      // 12 stays 12.
      if (bScroll && painter.m_axisY.AutoScroll) {
        maxWidth = Math.Max(wallWidth, 8);
      }
      else {
        maxWidth = wallWidth;
      }

      if (bScroll && painter.m_axisX.AutoScroll) {
        maxHeight = Math.Max(wallWidth, 8);
      }
      else {
        maxHeight = wallWidth;
      }

      painter.m_gx.CurrentObject = this;
      // Side wall starting at m_xWall and extending maxWidth in the direction of m_x3DSig. In
      // height it covers the content plus the floor thickness when there is a floor. In depth it
      // adds wallWidth on the side m_zSig points to: with zMax 40 and wallWidth 5 that is z 0..45,
      // or -5..40 when m_zSig is not positive.
      ptLow.x = scaleInfo.m_xWall;
      ptHigh.x = scaleInfo.m_xWall + maxWidth * scaleInfo.m_x3DSig;
      ptLow.y = rc.Y;
      ptHigh.y = rc.Bottom + (bHasFloor ? maxHeight : 0);
      ptLow.z = scaleInfo.m_zSig > 0 ? 0 : -wallWidth;
      ptHigh.z = scaleInfo.m_zSig > 0 ? scaleInfo.m_zMax + wallWidth : scaleInfo.m_zMax;
      painter.m_engine3D.Cuboid(painter.m_gx, ptLow, ptHigh, wallBrush, linePen, null,
                                Internal.Face.All, Internal.Flag3D.None);

      // Back wall across the content width. It keeps the previous y span and takes its depth from
      // m_zWall, thickness wallWidth in the m_zSig direction.
      ptLow.x = rc.Left;
      ptHigh.x = rc.Right;
      ptLow.z = scaleInfo.m_zWall;
      ptHigh.z = scaleInfo.m_zWall + wallWidth * scaleInfo.m_zSig;

      painter.m_engine3D.Cuboid(painter.m_gx, ptLow, ptHigh, wallBrush, linePen, null,
                                Internal.Face.All, Internal.Flag3D.None);

      // Floor slab just below the content, maxHeight thick and running the full depth from 0 to
      // m_zMax.
      if (bHasFloor) {

        ptLow.x = rc.Left;
        ptHigh.x = rc.Right;

        ptLow.y = rc.Bottom;
        ptHigh.y = rc.Bottom + maxHeight;

        ptLow.z = 0;
        ptHigh.z = scaleInfo.m_zMax;

        painter.m_engine3D.Cuboid(painter.m_gx, ptLow, ptHigh, wallBrush, linePen, null,
                                  Internal.Face.All, Internal.Flag3D.None);
      }

      wallBrush.Dispose();
      // CreateBorderPen reports through bDisposeLinePen whether this caller owns the pen.
      if (bDisposeLinePen) {
        linePen.Dispose();
      }

      painter.m_gx.CurrentObject = null;
    }

    /// <summary>
    /// Skipped when there is no title or the view is rotated. The highlight state is asked from the
    /// resolver only when highlighting is enabled.
    /// </summary>
    void DrawTitle(MarkHitDetector painter) {
      Rectangle rc;
      HighlightState hlState;

      if (!DoHighlightTitle(painter)) {
        return;
      }

      rc = GetTitleRect(painter.m_scaleInfo);
      hlState = HighlightState.Never;
      if (painter.m_modeHighlight != Internal.HighlightMode.Never) {
        hlState = painter.m_highlightManager.Resolver.GetState(Internal.Highlight.HighlightType.Pane, this);
      }

      // We specify no clipping array because we want to move the title.
      m_title.DrawTitle(painter, null, ref rc, true, hlState);
    }

    /// <summary>
    /// Shared by drawing and hit testing, so the title can only be hit when it would be drawn.
    /// </summary>
    bool DoHighlightTitle(Internal.PaintMarkBase painter) {
      return (m_title != null) && !painter.m_rotatedView;
    }

    /// <summary>
    /// Priority order: axes first, then the pane's content area (skipped when testing scroll bars),
    /// then the title. Returns null when nothing matches.
    /// </summary>
    internal Internal.IUIObject HitTest(MarkHitDetector painter, Rectangle[] rectangleArray, int x, int y, bool bScrollBarFlag) {
      Rectangle rcAxes, rcTitle;
      Internal.IUIObject foundObject;

      foundObject = m_axes.Locate(painter, rectangleArray, x, y, bScrollBarFlag);
      if (foundObject != null) {
        return foundObject;
      }

      if (!bScrollBarFlag) {
        rcAxes = GetContentRectangle(painter.m_scaleInfo);
        if (rcAxes.Contains(x, y)) {
          return this;
        }
      }

      if (!DoHighlightTitle(painter)) {
        return null;
      }

      rcTitle = GetTitleRect(painter.m_scaleInfo);
      if (rcTitle.Contains(x, y)) {
        return m_title;
      }

      return null;
    }

    /// <summary>
    /// Empty when hidden. Horizontal example: rcChart X 50 width 400 with offsets 100 (min) and 150
    /// (max) gives X 150 width 150. Vertical example: rcChart Y 20 height 300 with max 10 and min
    /// 200 gives Y 30 height 90.
    /// </summary>
    internal Rectangle GetContentRectangle(Internal.ScaleInfoBase scaleInfo) {
      Rectangle r;
      if (!m_bVisible) {
        return Rectangle.Empty;
      }

      r = (Rectangle)scaleInfo.m_rcChart;
      if (scaleInfo.m_bHorizontal) {
        r.X += m_offsetFromMin;
        r.Width -= m_offsetFromMin + m_offsetFromMax;
      }
      else {
        r.Y += m_offsetFromMax;
        r.Height -= m_offsetFromMin + m_offsetFromMax;
      }

      return r;
    }

    /// <summary>
    /// The chart rectangle is first shifted up and right by m_zDesp. The band thickness is the
    /// cached outer margin. Vertical example with zDesp 0: rcChart Y 20, offsetFromMax 40 and
    /// margin 24 give Y 37 and height 24, so the band ends at 61 while the content starts at 60.
    /// </summary>
    Rectangle GetTitleRect(Internal.ScaleInfoBase scaleInfo) {
      Rectangle r;
      int titleHeight;

      r = (Rectangle)scaleInfo.m_rcChart;
      r.Y -= scaleInfo.m_zDesp;
      r.X += scaleInfo.m_zDesp;

      titleHeight = m_outerVerticalAxisMargin;
      if (scaleInfo.m_bHorizontal) {
        // In a horizontal chart the band starts one pixel left of the content's right boundary.
        r.X = r.Right - m_offsetFromMax - 1;
        r.Width = titleHeight;
      }
      else {
        r.Y += m_offsetFromMax - titleHeight + 1;
        r.Height = titleHeight;
      }

      return r;
    }

    internal void UpdateTitleDock(Internal.ScaleInfoBase scaleInfo) {
      if (m_title != null) {
        // The dock side follows the chart orientation and matches where GetTitleRect places the
        // band.
        m_title.Dock = scaleInfo.m_bHorizontal ? DockArea.Left : DockArea.Bottom;
      }
    }

    /// <summary>
    /// minOffset and maxOffset are running values that the caller shares across panes. Each call
    /// first moves them inward by this pane's margin, and the caller sees that change. Example:
    /// maxPanes 400, totalP 2, proportion 1, m_proportion 1, both offsets 0 and margin 20 give
    /// offsetFromMin -20 and offsetFromMax 220. The casts truncate toward zero.
    /// </summary>
    internal void ComputeOffsets(int maxPanes, double proportion, double totalP, ref int minOffset, ref int maxOffset) {
      minOffset += m_outerVerticalAxisMargin;
      maxOffset -= m_outerVerticalAxisMargin;

      m_offsetFromMin = (int)((proportion - m_proportion) * maxPanes / totalP + maxOffset);
      m_offsetFromMax = (int)((totalP - proportion) * maxPanes / totalP + minOffset);
    }

    internal int OffsetFromMin {
      get {
        return m_offsetFromMin;
      }
    }

    internal int OffsetFromMax {
      get {
        return m_offsetFromMax;
      }
    }

    /// <summary>
    /// With both offsets zero, GetContentRectangle returns the whole chart rectangle.
    /// </summary>
    internal void ResetOffsets() {
      m_offsetFromMin = m_offsetFromMax = 0;
    }

    internal int Index {
      get {
        return m_index;
      }
    }

    internal Internal.IAmbient Ambient {
      get {
        return m_ambient;
      }
    }

    // IHitTestElement
    HitType Internal.IHitTestElement.HitType {
      get {
        return HitType.Pane;
      }
    }

    object Internal.IHitTestElement.ContextData {
      get {
        return null;
      }
    }
    // IUIObject

    int Internal.IUIObject.GetCommandMenu() {
      Internal.ICommand cmd = m_ambient.GetCommand(CommandId.EditTitle);
      cmd.Enabled = (m_ambient.ScaleInfo.IsChangeAllowed(AllowChanges.Titles)
                    && ((m_title == null) || !m_title.RichText));
      return 34;
    }

    /// <summary>
    /// Edit Title stops further handling and reads Title, which creates the title if needed. Color
    /// uses palette entry nID2 and handles three cases: a fully transparent pane recolors the
    /// chart, an ambient-derived color recolors the plot area with its alpha kept, and an explicit
    /// color is replaced with its alpha kept (alpha 128 stays 128). Unknown commands set
    /// e.bContinue, leaving the ref flag as passed.
    /// </summary>
    void Internal.IUIObject.OnCommandEvent(object sender, Internal.CommandsEventArgs e, ref bool bContinue) {
      switch ((CommandId)e.nID) {
      case CommandId.EditTitle:
        bContinue = false;
        this.Title.BeginEdit();
        break;
      case CommandId.Color:
        Color backColor = BackColor;
        Color businessColor = m_ambient.GetPaletteColor(e.nID2);
        if (backColor.A == 0) {
          ((Chart)m_ambient).BackColor = businessColor;
        }
        else if (m_backColor.IsFromAmbient) {
          // This cast assumes the ambient is the Chart itself.
          Chart chart = (Chart)m_ambient;
          chart.PlotAreaColor = ChartUtil.ApplyAlpha(chart.PlotAreaColor.A, m_ambient.GetPaletteColor(e.nID2));
        }
        else {
          BackColor = ChartUtil.ApplyAlpha(m_backColor.Get(null).A, businessColor);
        }
        break;
      default:
        e.bContinue = true;
        break;
      }
    }

    /// <summary>
    /// Default returns the title text, or empty when there is no title. Id formats as letter and
    /// index, so index 2 gives "B,2" in every culture.
    /// </summary>
    string Internal.IUIObject.GetString(Internal.UIString eType) {
      switch (eType) {
      case Internal.UIString.Default:
        if (m_title != null) {
          return m_title.Text;
        }

        break;
      case Internal.UIString.Id:
        return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", 'B', m_index);
      default:
        break;
      }

      return string.Empty;
    }

    object Internal.IUIObject.GetValue(Internal.UIValue type) {
      if (type == Internal.UIValue.FillColor) {
        // Returns the resolved color, so inherited colors are reported too.
        return BackColor;
      }

      return null;
    }

    bool Internal.IUIObject.MouseTrack(int x, int y) {
      return false;
    }

    ///<summary>Returns a System.String, containing the pane's index.</summary>
    public override string ToString() {
      // Shown one-based: index 0 gives "Pane #1", and an unassigned -1 gives "Pane #0".
      return "Pane #" + (m_index + 1).ToString(System.Globalization.CultureInfo.InvariantCulture);
    }

    ///<summary>Determines whether the pane is visible or not</summary>
    [
    System.ComponentModel.NotifyParentProperty(true),
    System.ComponentModel.DefaultValue(true),
    Internal.SfxDescriptionAttribute("Pane.Visible")
    ]
    public bool Visible {
      get {
        return m_bVisible;
      }

      set {
        // Showing or hiding changes every pane's layout and data mapping, hence the wider repaint
        // flags.
        m_bVisible = value;
        Repaint(Internal.RepaintFlags.PanesNeedRecalculation | Internal.RepaintFlags.PanesNeedRepaint
                | Internal.RepaintFlags.DataTransform | Internal.RepaintFlags.AllObjects);
      }
    }

    ///<summary>Gets the collection of axes that belong to this pane.</summary>    
    [System.ComponentModel.Browsable(false),
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
    ]
    public AxisYCollection Axes {
      get {
        return m_axes;
      }
    }

    ///<summary>Gets the primary vertical axis.</summary>    
    [
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
    Internal.SfxDescriptionAttribute("Pane.AxisY")
    ]
    public AxisY AxisY {
      // The first axis in the collection serves as the primary one.
      get {
        return m_axes[0];
      }
    }

    ///<summary>Gets or sets the proportion of this pane.</summary>
    [
    System.ComponentModel.NotifyParentProperty(true),
    System.ComponentModel.DefaultValue(1d),
    Internal.SfxDescriptionAttribute("Pane.Proportion")
    ]
    public double Proportion {
      get {
        return m_proportion;
      }

      set {
        // Only pane recalculation is requested; the new weight takes effect on the next
        // ComputeOffsets pass.
        m_proportion = value;
        Repaint(Internal.RepaintFlags.PanesNeedRecalculation | Internal.RepaintFlags.PanesNeedRepaint);
      }
    }

    ///<summary>Gets or sets the margin between the panes.</summary>
    [
    System.ComponentModel.NotifyParentProperty(true),
    System.ComponentModel.DefaultValue(-1),
    Internal.SfxDescriptionAttribute("Pane.Separation")
    ]
    public int Separation {
      get {
        return m_separation;
      }

      set {
        m_separation = value;
        Repaint(Internal.RepaintFlags.PanesNeedRecalculation | Internal.RepaintFlags.PanesNeedRepaint);
      }
    }

    ///<summary>Gets the Title of this pane.</summary>    
    [
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
    System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter)),
    Internal.SfxDescriptionAttribute("Pane.Title"),
    System.ComponentModel.NotifyParentProperty(true)
    ]
    public Title Title {
      get {
        // Reading this property creates a title, so ShouldSerializeTitle turns true from then on.
        if (m_title == null) {
          m_title = new Title();
          m_title.Alignment = m_title.AlignmentDefault = StringAlignment.Near;
          Internal.AmbientUtils.SetAmbient(m_title, m_ambient);
        }

        return m_title;
      }

      set {
        // Accepts null, which removes the title; the pane band is then recalculated.
        m_title = value;
        Repaint(Internal.RepaintFlags.PanesNeedRecalculation | Internal.RepaintFlags.PanesNeedRepaint);
      }
    }

    ///<summary>Gets or sets the adornment drawn inside the pane's background.</summary>
    [
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
    System.ComponentModel.Browsable(false)
    ]
    public Internal.IAdornment Background {
      get {
        return m_background;
      }

      set {
        // The adornment's host is the ambient when it implements IAdornmentHost, otherwise null.
        m_background = value;
        if (m_background != null) {
          m_background.Host = (Ambient as Internal.IAdornmentHost);
        }

        Repaint();
      }
    }

    ///<summary>Gets or sets the pane's BackColor.</summary>
    [Internal.SfxDescriptionAttribute("Pane.BackColor")]
    public Color BackColor {
      get {
        return m_backColor.Get(m_ambient);
      }

      set {
        m_backColor.Set(value);
        Repaint();
      }
    }

    ///<summary>Gets the bounds of the pane</summary>
    [
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
    System.ComponentModel.Browsable(false)
    ]
    public Rectangle BoundingRectangle {
      get {
        // Forces the scale info to update first so the rectangle reflects the current layout; an
        // ambient must be attached.
        m_ambient.UpdateScaleInfo(null, false, Rectangle.Empty);
        return GetContentRectangle(m_ambient.ScaleInfo);
      }
    }

    ///<summary>This property is for 			internal use.		</summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public bool ShouldSerializeBackColor() {
      // Designer hook: the color is persisted only when it was set explicitly rather than
      // inherited.
      return !m_backColor.IsFromAmbient;
    }

    ///<summary>This property is for 			internal use.		</summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public void ResetBackColor() {
      // Designer reset pair for ShouldSerializeBackColor.
      m_backColor.Set(Color.Empty);
    }

    ///<summary>This property is for 			internal use.		</summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public bool ShouldSerializeTitle() {
      return m_title != null;
    }

    ///<summary>This property is for 			internal use.		</summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public bool ShouldSerializeAxisY() {
      // The primary axis is written only for panes with an index above 0.
      return m_index > 0;
    }
  }
}
