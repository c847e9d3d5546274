// Stand-in for SpreadsheetGear.Windows.Forms.FormulaBar, handing on to NPOI: a name box (Controls(0),
// showing the active cell's address) and a formula box (Controls(1), showing what the cell holds as
// typed; Enter enters it). It serves the WorkbookView beside it in the same parent.
using System;
using System.Linq;
using System.Windows.Forms;

namespace SpreadsheetGear.Windows.Forms
{
    public class FormulaBar : UserControl
    {
        private readonly ComboBox _name = new ComboBox();
        private readonly TextBox _formula = new TextBox();
        private WorkbookView _view;

        public FormulaBar()
        {
            Controls.Add(_name);
            Controls.Add(_formula);
            _formula.KeyDown += FormulaKeyDown;
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            _name.SetBounds(3, 3, 100, _name.Height);
            _formula.SetBounds(108, 3, Math.Max(20, ClientSize.Width - 111), _formula.Height);
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (Parent != null) { Parent.ControlAdded -= ParentControlAdded; Parent.ControlAdded += ParentControlAdded; }
            Attach();
        }

        private void ParentControlAdded(object sender, ControlEventArgs e) { Attach(); }

        private void Attach()
        {
            var view = Parent?.Controls.OfType<WorkbookView>().FirstOrDefault();
            if (view == _view) return;
            if (_view != null) _view.ActiveCellChanged -= Sync;
            _view = view;
            if (_view != null) _view.ActiveCellChanged += Sync;
            Sync(this, EventArgs.Empty);
        }

        private void Sync(object sender, EventArgs e)
        {
            var cell = _view?.ActiveCell;
            _name.Text = cell == null ? "" : Address.Format(cell.R1, cell.C1, cell.R1, cell.C1, false, false, cell.S.Book.MaxRow, cell.S.Book.MaxColumn);
            _formula.Text = cell == null ? "" : cell.S.FormulaAt(cell.R1, cell.C1);
        }

        private void FormulaKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.SuppressKeyPress = true;
                if (_view != null && _view.EnterFromBar(_formula.Text)) _view.Focus();
            }
            else if (e.KeyCode == Keys.Escape) { e.SuppressKeyPress = true; Sync(this, EventArgs.Empty); }
        }
    }
}
