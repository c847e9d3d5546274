/*
 * A tab page for viewing and editing one chart axis: gridlines, interlacing, scale step and
 * bounds, label format and decimals, logarithmic scale and label angle. Bind must run first to set
 * the chart and axis. The controls are built the first time the page becomes visible, and
 * UpdateData then copies the axis state into them. Edits stay in the controls, in savedColor and
 * in savedLabelsFormat (a clone of the axis label format) until Reset writes them all back to the
 * axis and repaints the chart. Scale text is converted both ways through ScaleUnit, with blank or
 * "Auto" text meaning the axis chooses the value.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Resources;

using System.Windows.Forms;

namespace DravoTec.WinForms.Internal.UI
{
/// <summary>
/// Base for axis tab pages; its defaults do nothing on Bind and Reset and report the page as always
/// ready.
/// </summary>
internal class AxisTabPageBase : TabPage
{
  public virtual void Reset() { }
  public virtual bool IsReady() { return true; }
  public virtual void Bind(object context, IUIObject obj, ControlFactory factory) { }
}

internal sealed class AxisSettingsPage : AxisTabPageBase
{
  /// <summary>
  /// Repaint flags passed to chart.Repaint once Reset has written the settings back.
  /// </summary>
  private const RepaintFlags AxisRepaintFlags = (RepaintFlags)0x1F1020;

  private System.Resources.ResourceSet resources;
  private DravoTec.WinForms.Chart chart;
  private IAmbient iAmbient;
  private DravoTec.WinForms.Axis axis;
  private System.Windows.Forms.GroupBox groupGridlines;
  private System.Windows.Forms.Label lbTickmark;
  private System.Windows.Forms.Label lbGridColor;
  private System.Windows.Forms.Label lbGridStyle;
  private System.Windows.Forms.Label lbGridWeight;
  private DravoTec.WinForms.CommandDropDown cbGridColor;
  private System.Windows.Forms.ComboBox cbTickmark;
  private System.Windows.Forms.ComboBox cbGridStyle;
  private System.Windows.Forms.ComboBox cbGridWeight;
  private System.Windows.Forms.CheckBox checkGridlines;
  private System.Windows.Forms.TextBox textStep;
  private System.Windows.Forms.Label lbStep;
  private System.Windows.Forms.Label lbMin;
  private System.Windows.Forms.TextBox textMin;
  private System.Windows.Forms.Label lbMax;
  private System.Windows.Forms.TextBox textMax;
  private System.Windows.Forms.Label lbDecimals;
  private System.Windows.Forms.NumericUpDown udDecimals;
  private System.Windows.Forms.Label lbFormat;
  private System.Windows.Forms.ComboBox cbFormat;
  private System.Windows.Forms.CheckBox checkInterlaced;
  private System.Windows.Forms.CheckBox checkLogarithmic;
  private System.Windows.Forms.GroupBox groupScale;
  private System.Windows.Forms.ComboBox cbLabelAngle;
  private System.Windows.Forms.Label lbLabelAngle;
  private System.Windows.Forms.CheckBox check2Levels;
  private DravoTec.WinForms.CommandDropDown cbInterlacedColor;
  private System.Windows.Forms.GroupBox groupLabels;
  private System.Windows.Forms.Label lbInterlacedColor;

  /// <summary>
  /// Translucent highlight brush for selected combo items, created once in Build and disposed with
  /// the handle.
  /// </summary>
  private Brush redBrush;

  /// <summary>
  /// Working grid colour: loaded from the major gridline, changed by the colour dropdown, used to
  /// preview the style and weight lists, and written back in Reset.
  /// </summary>
  private Color savedColor;
  /// <summary>
  /// Clone of the axis label format, so format and decimal edits reach the axis only when Reset
  /// copies them across.
  /// </summary>
  private ValueFormat savedLabelsFormat;

  public AxisSettingsPage(System.Resources.ResourceSet resources)
  {
    this.resources = resources;
  }

  public override void Bind(object context, IUIObject obj, ControlFactory factory)
  {
    // The context must be a Chart, or the cast throws; any obj that is not an Axis falls back to
    // the chart's Y axis.
    chart = (DravoTec.WinForms.Chart)context;
    iAmbient = chart;
    axis = obj as DravoTec.WinForms.Axis;
    if (axis == null)
      axis = chart.AxisY;
    Text = iAmbient.GetStringFromTable(axis.YAxis ? "YAxis" : "XAxis");
  }

  public override bool IsReady() { return true; }

  protected override void OnVisibleChanged(EventArgs ev)
  {
    if (Visible)
    {
      // Controls are built only once, on the first time the page is shown; later visibility
      // changes keep the existing controls.
      if (Controls.Count == 0)
        Build();
    }
  }

  protected override void OnHandleDestroyed(EventArgs e)
  {
    base.OnHandleDestroyed(e);
    if (redBrush != null)
      redBrush.Dispose();
  }

  void Build()
  {
    ResourceLookup rm = new ResourceLookup(resources, typeof(AxisSettingsPage));
    DravoTec.WinForms.CommandCollection commands = chart.Commands;

    if (redBrush == null)
      redBrush = new SolidBrush(Color.FromArgb(64, SystemColors.Highlight.R, SystemColors.Highlight.G, SystemColors.Highlight.B));

    SuspendLayout();
    this.lbTickmark = rm.Label("lbTickmark");
    this.lbGridColor = rm.Label("lbGridColor");
    this.lbGridStyle = rm.Label("lbGridStyle");
    this.lbGridWeight = rm.Label("lbGridWeight");
    this.cbTickmark = rm.ComboBox("cbTickmark");
    this.cbGridColor = rm.ColorComboBox("cbGridColor", commands, 19, axis.Grids.Major.Color.ToArgb());
    this.cbGridStyle = rm.ComboBox("cbGridStyle");
    this.cbGridWeight = rm.ComboBox("cbGridWeight");
    this.checkGridlines = rm.CheckBox("checkGridlines");
    this.checkInterlaced = rm.CheckBox("checkInterlaced");
    this.lbInterlacedColor = rm.Label("lbInterlacedColor");
    this.cbInterlacedColor = rm.ColorComboBox("cbInterlacedColor", commands, 19, axis.Grids.InterlacedColor.ToArgb());
    // Each group box is created from the child controls listed after its name.
    this.groupGridlines = rm.GroupBox("groupGridlines", checkGridlines, lbTickmark, cbTickmark, lbGridColor, cbGridColor, lbGridStyle, cbGridStyle, lbGridWeight, cbGridWeight, checkInterlaced, lbInterlacedColor, cbInterlacedColor);
    this.lbStep = rm.Label("lbStep");
    this.lbMin = rm.Label("lbMin");
    this.lbMax = rm.Label("lbMax");
    this.lbFormat = rm.Label("lbFormat");
    this.lbDecimals = rm.Label("lbDecimals");
    this.textStep = rm.TextBox("textStep");
    this.textMin = rm.TextBox("textMin");
    this.textMax = rm.TextBox("textMax");
    this.udDecimals = rm.NumericUpDown("udDecimals");
    this.cbFormat = rm.ComboBox("cbFormat");
    this.checkLogarithmic = rm.CheckBox("checkLog");
    this.groupScale = rm.GroupBox("groupScale", lbStep, textStep, lbMin, textMin, lbMax, textMax, lbDecimals, udDecimals, lbFormat, cbFormat, checkLogarithmic);
    this.check2Levels = rm.CheckBox("check2Levels");
    this.cbLabelAngle = rm.ComboBox("cbLabelAngle");
    this.lbLabelAngle = rm.Label("lbLabelAngle");
    this.groupLabels = rm.GroupBox("groupLabels", check2Levels, lbLabelAngle, cbLabelAngle);

    cbGridStyle.SetList(typeof(DashStyle));
    // The last entry is dropped; the remaining indices are cast straight to DashStyle in Reset and
    // DrawItemDashStyle, so their order must match the enum's.
    cbGridStyle.Items.RemoveAt(cbGridStyle.Items.Count - 1);
    cbGridWeight.SetList(1, 5);
    cbTickmark.SetList(typeof(DravoTec.WinForms.TickMark));
    cbLabelAngle.SetList((IAmbient)chart, "Label{0}", 3);
    cbGridStyle.DrawMode = DrawMode.OwnerDrawFixed;
    cbGridWeight.DrawMode = DrawMode.OwnerDrawFixed;
    cbFormat.DrawMode = DrawMode.OwnerDrawFixed;
    cbLabelAngle.DrawMode = DrawMode.OwnerDrawFixed;
    cbTickmark.DrawMode = DrawMode.OwnerDrawFixed;

    // Handlers are attached before UpdateData, so setting udDecimals.Value during loading already
    // raises onDecimalUpDown.
    cbGridStyle.DrawItem += new DrawItemEventHandler(this.DrawItemDashStyle);
    cbGridWeight.DrawItem += new DrawItemEventHandler(this.DrawItemGridWeight);
    cbFormat.DrawItem += new DrawItemEventHandler(this.DrawItemFormat);
    cbLabelAngle.DrawItem += new DrawItemEventHandler(this.DrawItemLabelAngle);
    cbTickmark.DrawItem += new DrawItemEventHandler(this.DrawItemTickMark);
    cbFormat.SelectedIndexChanged += onFormatIndexChanged;
    cbGridColor.AddSelectionChanged(onGridGColorChanged);
    checkInterlaced.CheckedChanged += onInterlacedCheckChanged;
    udDecimals.ValueChanged += onDecimalUpDown;

    Controls.AddRange(new Control[] { groupGridlines, groupScale, groupLabels });
    UpdateData();
    ResumeLayout(false);
  }

  public override void Reset()
  {
    // Despite its name, Reset applies the page's edits to the axis rather than discarding them.
    if (savedColor != axis.Grids.Major.Color)
      axis.Grids.Major.Color = savedColor;

    int index = cbInterlacedColor.SelectedId;
    // A non-negative SelectedId is a palette index, and the current interlaced alpha is kept;
    // otherwise ItemNumber is read as a full ARGB value.
    Color interlacedColor = (index >= 0) ? Color.FromArgb(axis.Grids.InterlacedColor.A, iAmbient.GetPaletteColor(index)) : Color.FromArgb(cbInterlacedColor.ItemNumber);
    if (interlacedColor != axis.Grids.InterlacedColor)
      axis.Grids.InterlacedColor = interlacedColor;

    DravoTec.WinForms.GridLine gridLine = axis.Grids.Major;
    gridLine.TickMark = (DravoTec.WinForms.TickMark)cbTickmark.SelectedIndex;
    gridLine.Style = (DashStyle)cbGridStyle.SelectedIndex;
    // Combo indices start at zero and widths at one, so index 2 gives a width of 3.
    gridLine.Width = (short)(cbGridWeight.SelectedIndex + 1);
    gridLine.Visible = checkGridlines.Checked;
    axis.Grids.Interlaced = checkInterlaced.Checked;
    axis.Staggered = check2Levels.Checked;
    DravoTec.WinForms.ValueFormat labelsFormat = axis.LabelsFormat;
    labelsFormat.Decimals = savedLabelsFormat.Decimals;
    labelsFormat.Format = savedLabelsFormat.Format;
    // Runs after the saved format is copied back, because parsing the scale text uses
    // savedLabelsFormat.
    updateScale();

    // The indeterminate state appears only when the loaded base was neither 0 nor 10, and in that
    // state the existing base is kept.
    if (checkLogarithmic.CheckState != CheckState.Indeterminate)
      axis.LogBase = checkLogarithmic.CheckState == CheckState.Checked ? 10 : 0;

    int labelAngle;
    // Index 0 is 0°, index 1 is 90°, and any other selection is 45°.
    switch (cbLabelAngle.SelectedIndex)
    {
      case 1:
        labelAngle = 90;
        break;
      case 0:
        labelAngle = 0;
        break;
      default:
        labelAngle = 45;
        break;
    }
    axis.LabelAngle = (short)labelAngle;
    chart.Repaint(AxisRepaintFlags);
  }

  private void UpdateData()
  {
    DravoTec.WinForms.GridLine gridLine = axis.Grids.Major;
    savedColor = gridLine.Color;
    cbTickmark.SelectedIndex = (int)gridLine.TickMark;
    cbGridStyle.SelectedIndex = (int)gridLine.Style;
    cbGridWeight.SelectedIndex = (int)gridLine.Width - 1;
    checkGridlines.Checked = gridLine.Visible;
    checkInterlaced.Checked = axis.Grids.Interlaced;
    check2Levels.Checked = axis.Staggered;
    // From here on the page edits only this clone; the axis format is not changed until Reset.
    savedLabelsFormat = axis.LabelsFormat.Clone();
    DravoTec.WinForms.ValueFormat labelsFormat = axis.LabelsFormat;

    bool isDateTime = labelsFormat.IsDateTime;
    // Date-time formats are listed from value 5 to 8 and the rest from 0 to 4, so the selected
    // index is the format minus 5 for dates, for example format 7 gives index 2.
    if (isDateTime)
      cbFormat.SetList(5, 8);
    else
      cbFormat.SetList(0, 4);

    // The handler is detached so that choosing the initial index does not run setLabelFormat
    // against text boxes that enableScaleData has not yet filled.
    cbFormat.SelectedIndexChanged -= onFormatIndexChanged;
    cbFormat.SelectedIndex = (int)(isDateTime ? labelsFormat.Format - 5 : labelsFormat.Format);
    cbFormat.SelectedIndexChanged += onFormatIndexChanged;
    enableScaleData();

    udDecimals.Enabled = !isDateTime;
    // enableScaleData has already filled the boxes, so the onDecimalUpDown round trip this raises
    // reads real values.
    udDecimals.Value = (decimal)labelsFormat.Decimals;
    checkLogarithmic.Enabled = chart.IsChangeAllowed(DravoTec.WinForms.AllowChanges.LogarithmicScale);

    checkLogarithmic.CheckState = axis.LogBase == 0 ? CheckState.Unchecked : (axis.LogBase == 10 ? CheckState.Checked : CheckState.Indeterminate);
    // Three-state mode is turned on only to show an unusual existing base; a normal base gives a
    // plain two-state box.
    checkLogarithmic.ThreeState = checkLogarithmic.CheckState == CheckState.Indeterminate;

    int axisLableAngle = (int)axis.LabelAngle;
    switch (axisLableAngle)
    {
      case 90:
        cbLabelAngle.SelectedIndex = 1;
        break;
      case 0:
        cbLabelAngle.SelectedIndex = 0;
        break;
      // Angles other than 0 and 90, such as 30, show as the third entry and are written back as 45
      // if Reset runs.
      default:
        cbLabelAngle.SelectedIndex = 2;
        break;
    }

    textStep.Enabled = chart.IsChangeAllowed(DravoTec.WinForms.AllowChanges.AxisStep);
    bool allowScale = chart.IsChangeAllowed(DravoTec.WinForms.AllowChanges.AxisScale);
    textMin.Enabled = allowScale;
    textMax.Enabled = allowScale;
    enableIntChanged();
  }

  #region Gridlines
  private void DrawItemDashStyle(object sender, DrawItemEventArgs ev)
  {
    SetItemColor(sender, ev);
    using (Pen pen = new Pen(savedColor, 2))
    {
      // The item index is used directly as the DashStyle value.
      pen.DashStyle = (DashStyle)ev.Index;
      int y = (ev.Bounds.Y + ev.Bounds.Bottom) / 2;
      ev.Graphics.DrawLine(pen, ev.Bounds.X + 2, y, ev.Bounds.Right - 2, y);
    }
  }

  private void DrawItemGridWeight(object sender, DrawItemEventArgs ev)
  {
    SetItemColor(sender, ev);
    // Index 0 draws a 1-pixel line, so each preview matches the width that Reset would apply.
    using (Pen pen = new Pen(savedColor, (float)(ev.Index + 1)))
    {
      int y = (ev.Bounds.Y + ev.Bounds.Bottom) / 2;
      ev.Graphics.DrawLine(pen, ev.Bounds.X + 2, y, ev.Bounds.Right - 2, y);
    }
  }

  private void onGridGColorChanged(object sender, EventArgs e)
  {
    int index = cbGridColor.SelectedId;

    savedColor = (index >= 0) ? Color.FromArgb(savedColor.A, iAmbient.GetPaletteColor(index)) : Color.FromArgb(cbGridColor.ItemNumber);
    // Both lists preview savedColor, so they are redrawn to show the new colour.
    cbGridWeight.Invalidate();
    cbGridStyle.Invalidate();
  }
  #endregion
  #region Label
  private void DrawItemFormat(object sender, DrawItemEventArgs ev)
  {
    SetItemColor(sender, ev);

    StringFormat format = new StringFormat();
    format.LineAlignment = StringAlignment.Center;
    // Items hold AxisFormat values; each is shown as the string-table text for its enum name.
    DravoTec.WinForms.AxisFormat axisFormat = (DravoTec.WinForms.AxisFormat)cbFormat.Items[ev.Index];
    ev.Graphics.DrawString(iAmbient.GetStringFromTable(axisFormat.ToString()), ev.Font, SystemBrushes.WindowText, ev.Bounds, format);
  }

  private void DrawItemLabelAngle(object sender, DrawItemEventArgs ev)
  {
    SetItemColor(sender, ev);

    StringFormat format = new StringFormat();
    format.LineAlignment = StringAlignment.Center;
    ev.Graphics.DrawString(cbLabelAngle.Items[ev.Index].ToString(), ev.Font, SystemBrushes.WindowText, ev.Bounds, format);
  }

  private void DrawItemTickMark(object sender, DrawItemEventArgs ev)
  {
    SetItemColor(sender, ev);

    StringFormat format = new StringFormat();
    format.LineAlignment = StringAlignment.Center;
    ev.Graphics.DrawString(iAmbient.GetStringFromTable(cbTickmark.Items[ev.Index].ToString()), ev.Font, SystemBrushes.WindowText, ev.Bounds, format);
  }
  #endregion
  #region OnChecks
  private void onInterlacedCheckChanged(object sender, EventArgs e)
  {
    enableIntChanged();
  }
  #endregion
  #region OnScale
  private void onDecimalUpDown(object sender, EventArgs e)
  {
    // The decimals are changed on the clone, and the same format is then reapplied so that the
    // text boxes are parsed and rewritten with the new precision.
    savedLabelsFormat.Decimals = Convert.ToInt16(udDecimals.Value, chart.Culture);
    setLabelFormat(savedLabelsFormat.Format);
  }
  private void onFormatIndexChanged(object sender, EventArgs e)
  {
    setLabelFormat((DravoTec.WinForms.AxisFormat)cbFormat.Items[cbFormat.SelectedIndex]);

  }

  #endregion

  private void updateScale()
  {
    // The sentinels mean no value was given: min stays at MaxValue and max at MinValue when the
    // text is blank, "Auto" or fails to parse, and the matching axis property is then left
    // unchanged.
    double min = double.MaxValue;
    double max = double.MinValue;
    double step = 0.0d;
    validateFormat(ref min, ref max, ref step);
    if (step != double.MaxValue)
      axis.Step = step;
    if (min != double.MaxValue)
      axis.Min = min;
    if (max != double.MinValue)
      axis.Max = max;
  }


  /// <summary>
  /// Reads step, min and max from the text boxes into the ref arguments and multiplies each by
  /// ScaleUnit. A FormatException leaves that argument at the value it came in with.
  /// </summary>
  void validateFormat(ref double min, ref double max, ref double step)
  {
    string autoString = iAmbient.GetStringFromTable("Auto");
    double scaleUnit = axis.ScaleUnit;

    #region Get step
    try
    {
      string stepString = textStep.Text;
      // Blank or "Auto" text (case-insensitive) gives a step of 0, which setScaleData shows again
      // as "Auto".
      if (stepString.Length == 0 || string.Compare(stepString, autoString, true, savedLabelsFormat.Culture) == 0)
        step = 0.0;
      else if (!savedLabelsFormat.IsDateTime)
        step = savedLabelsFormat.Parse(stepString) * scaleUnit;
      else
      {
        double days;
        // Time formats read the step as a TimeSpan measured in days; other date formats read it as
        // a whole number of days.
        if (savedLabelsFormat.IsTime)
        {
          TimeSpan timeSpan = TimeSpan.Parse(stepString);
          days = timeSpan.TotalDays;
        }
        else
          days = int.Parse(stepString, savedLabelsFormat.Culture);
        step = days * scaleUnit;
      }
    }
    catch (FormatException)
    {
    }
    #endregion
    #region Get min
    try
    {
      string minString = textMin.Text;
      if (!(minString.Length == 0 || string.Compare(minString, autoString, true, savedLabelsFormat.Culture) == 0))
        min = savedLabelsFormat.Parse(minString) * scaleUnit;
    }
    catch (FormatException)
    {
    }

    #endregion
    #region Get Max
    try
    {
      string maxString = textMax.Text;
      if (!(maxString.Length == 0 || string.Compare(maxString, autoString, true, savedLabelsFormat.Culture) == 0))
        max = savedLabelsFormat.Parse(maxString) * scaleUnit;
    }
    catch (FormatException)
    {
    }

    #endregion
  }

  void enableScaleData()
  {
    // With AutoScale on, the sentinels make formatDouble show "Auto" for min and max.
    double min = axis.AutoScale ? double.MaxValue : axis.Min;
    double max = axis.AutoScale ? double.MinValue : axis.Max;
    setScaleData(min, max, axis.Step);
  }



  void setScaleData(double min, double max, double step)
  {
    if (!savedLabelsFormat.IsDateTime)
      textStep.Text = this.formatDouble(Math.Abs(step), step <= 0.0, savedLabelsFormat);
    else if (step <= 0.0)
      textStep.Text = this.formatDouble(0.0, true, null);
    else if (savedLabelsFormat.IsTime)
    {
      // The step is in days and is converted to 100 ns ticks, so a step of 0.5 becomes
      // 432,000,000,000 ticks, shown as "12:00:00".
      TimeSpan time = new TimeSpan((long)(step * 24.0 * 60.0 * 60.0 * 10000000.0));
      textStep.Text = time.ToString();
    }
    else
      textStep.Text = ((int)step).ToString(chart.Culture);

    textMin.Text = this.formatDouble(min, min == double.MaxValue, savedLabelsFormat);
    textMax.Text = this.formatDouble(max, max == double.MinValue, savedLabelsFormat);
  }

  /// <summary>
  /// The text is parsed under the old format before the new format is set, and then it is
  /// redisplayed under the new one. Typed values survive a change of format this way.
  /// </summary>
  private void setLabelFormat(DravoTec.WinForms.AxisFormat format)
  {
    double min = double.MaxValue;
    double max = double.MinValue;
    double step = 0.0d;
    validateFormat(ref min, ref max, ref step);

    savedLabelsFormat.Format = format;
    setScaleData(min, max, step);

  }

  private void enableIntChanged()
  {
    cbInterlacedColor.Enabled = checkInterlaced.Checked;
  }
  #region Helper

  private string formatDouble(double value, bool autoValue, DravoTec.WinForms.ValueFormat valueFormat)
  {
    if (autoValue)
      return iAmbient.GetStringFromTable("Auto");
    // This is the inverse of the multiplication in validateFormat: with a ScaleUnit of 1000, a
    // value of 5000 is formatted as 5.
    double scaleValue = value / axis.ScaleUnit;
    return valueFormat.FormatString(scaleValue);
  }

  private void SetItemColor(object sender, DrawItemEventArgs ev)
  {
    // Disabled lists use the control colour; in enabled lists the selected item gets the
    // translucent highlight and all other items get the window colour.
    Brush brush = (((Control)sender).Enabled ? ((ev.State & DrawItemState.Selected) != 0) ? this.redBrush : SystemBrushes.Window : SystemBrushes.Control);
    ev.Graphics.FillRectangle(brush, ev.Bounds);
  }
  #endregion

}
}
