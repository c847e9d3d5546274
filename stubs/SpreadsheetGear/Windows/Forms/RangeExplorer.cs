// Stand-in for SpreadsheetGear.Windows.Forms.RangeExplorer, handing on to NPOI: a plain "Format
// Cells" dialog for the selection of the workbook set's active sheet, with the pages the flags ask
// for: number format, horizontal alignment, font style and size, thin borders, fill colour and the
// Locked flag. OK applies what was changed.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SpreadsheetGear.Windows.Forms
{
    public class RangeExplorer : Form
    {
        private readonly Area _range;
        private readonly ComboBox _format = new ComboBox(), _align = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly CheckBox _bold = new CheckBox { Text = "Bold", AutoSize = true }, _italic = new CheckBox { Text = "Italic", AutoSize = true };
        private readonly NumericUpDown _size = new NumericUpDown { Minimum = 1, Maximum = 409, DecimalPlaces = 1 };
        private readonly CheckBox _border = new CheckBox { Text = "Thin border on every edge", AutoSize = true };
        private readonly CheckBox _noFill = new CheckBox { Text = "No fill", AutoSize = true };
        private readonly Button _fill = new Button { Text = "Colour...", AutoSize = true };
        private readonly CheckBox _locked = new CheckBox { Text = "Locked", AutoSize = true };
        private readonly RangeExplorerCategoryFlags _pages;
        private Color _fillColor;
        private bool _fillChanged;

        public RangeExplorer(IWorkbookSet workbookSet, RangeExplorerCategoryFlags categories)
        {
            _pages = categories;
            var set = workbookSet as WorkbookSet;
            var sheet = (set?.ActiveBook ?? (set != null && set.Books.Count > 0 ? set.Books[0] : null))?.ActiveSheet as Sheet;
            _range = sheet == null ? null : sheet.Selection ?? new Area(sheet, 0, 0, 0, 0);
            Text = "Format Cells";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
            Action<string, Control[]> row = (label, controls) =>
            {
                table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
                var flow = new FlowLayoutPanel { AutoSize = true };
                flow.Controls.AddRange(controls);
                table.Controls.Add(flow);
            };
            if (_range != null)
            {
                if (Has(RangeExplorerCategoryFlags.Number))
                {
                    _format.Width = 200;
                    // The user gets only these ten codes or one typed by hand, whereas
                    // SpreadsheetGear's own Number page builds formats by category as Excel's
                    // dialog does; an empty box leaves the format unchanged on OK.
                    _format.Items.AddRange(new object[] { "General", "0", "0.00", "#,##0", "#,##0.00", "$#,##0_);($#,##0)", "$#,##0.00_);($#,##0.00)", "0%", "0.00%", "@" });
                    _format.Text = _range.NumberFormat;
                    row("Number format:", new Control[] { _format });
                }
                if (Has(RangeExplorerCategoryFlags.Alignment))
                {
                    _align.Items.AddRange(Enum.GetNames(typeof(HAlign)));
                    _align.SelectedItem = _range.HorizontalAlignment.ToString();
                    row("Horizontal:", new Control[] { _align });
                }
                if (Has(RangeExplorerCategoryFlags.Font))
                {
                    // Font covers only bold, italic and size; SpreadsheetGear's own Font page also
                    // sets the name, colour and underline, which this stub leaves as they are.
                    _bold.Checked = _range.Font.Bold;
                    _italic.Checked = _range.Font.Italic;
                    _size.Value = (decimal)Math.Min(409, Math.Max(1, _range.Font.Size));
                    row("Font:", new Control[] { _bold, _italic, _size });
                }
                if (Has(RangeExplorerCategoryFlags.Border))
                {
                    // The checkbox reads only the bottom edge, and OK sets a thin continuous line
                    // or none on every BordersIndex value, whereas SpreadsheetGear's own Border
                    // page lets the user pick line styles, weights, colours and single edges.
                    _border.Checked = _range.Borders[BordersIndex.EdgeBottom].LineStyle != LineStyle.None;
                    row("Border:", new Control[] { _border });
                }
                if (Has(RangeExplorerCategoryFlags.Pattern))
                {
                    // Fill is one solid colour or none (Transparent on OK), whereas
                    // SpreadsheetGear's own Pattern page also offers pattern styles and pattern
                    // colours.
                    _fillColor = _range.Interior.Color;
                    _noFill.Checked = _fillColor.A == 0;
                    _fill.BackColor = _noFill.Checked ? SystemColors.Control : _fillColor;
                    _fill.Click += (s, e) =>
                    {
                        using (var dlg = new ColorDialog { Color = _fillColor.A == 0 ? Color.White : _fillColor })
                            if (dlg.ShowDialog(this) == DialogResult.OK) { _fillColor = dlg.Color; _fill.BackColor = dlg.Color; _noFill.Checked = false; _fillChanged = true; }
                    };
                    _noFill.CheckedChanged += (s, e) => _fillChanged = true;
                    row("Fill:", new Control[] { _fill, _noFill });
                }
                if (Has(RangeExplorerCategoryFlags.Protection))
                {
                    _locked.Checked = _range.Locked;
                    row("Protection:", new Control[] { _locked });
                }
            }
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += (s, e) => Apply();
            var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Bottom };
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            var outer = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown };
            outer.Controls.Add(table);
            outer.Controls.Add(buttons);
            Controls.Add(outer);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private bool Has(RangeExplorerCategoryFlags page) { return (_pages & page) != 0; }

        private void Apply()
        {
            if (_range == null) return;
            if (Has(RangeExplorerCategoryFlags.Number) && _format.Text != "" && _format.Text != _range.NumberFormat) _range.NumberFormat = _format.Text;
            if (Has(RangeExplorerCategoryFlags.Alignment) && _align.SelectedItem != null) _range.HorizontalAlignment = (HAlign)Enum.Parse(typeof(HAlign), (string)_align.SelectedItem);
            if (Has(RangeExplorerCategoryFlags.Font))
            {
                if (_bold.Checked != _range.Font.Bold) _range.Font.Bold = _bold.Checked;
                if (_italic.Checked != _range.Font.Italic) _range.Font.Italic = _italic.Checked;
                if ((double)_size.Value != _range.Font.Size) _range.Font.Size = (double)_size.Value;
            }
            if (Has(RangeExplorerCategoryFlags.Border) && _border.Checked != (_range.Borders[BordersIndex.EdgeBottom].LineStyle != LineStyle.None))
                foreach (BordersIndex edge in Enum.GetValues(typeof(BordersIndex)))
                {
                    var b = _range.Borders[edge];
                    b.Weight = BorderWeight.Thin;
                    b.LineStyle = _border.Checked ? LineStyle.Continuous : LineStyle.None;
                }
            if (Has(RangeExplorerCategoryFlags.Pattern) && _fillChanged) _range.Interior.Color = _noFill.Checked ? Color.Transparent : _fillColor;
            if (Has(RangeExplorerCategoryFlags.Protection) && _locked.Checked != _range.Locked) _range.Locked = _locked.Checked;
        }
    }
}
