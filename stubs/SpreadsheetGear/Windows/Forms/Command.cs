// Stand-in for SpreadsheetGear.Windows.Forms, handing on to NPOI: undoable commands, the command
// manager of a workbook and the event arguments of WorkbookView. Undo of a command restores a copy
// of the whole workbook written (by NPOI) before it ran; undo of a cell edit re-enters the old entry.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SpreadsheetGear.Windows.Forms
{
    public abstract class Command
    {
        protected Command(IWorkbook workbook) { Workbook = workbook; }

        internal IWorkbook Workbook { get; }

        public virtual string DisplayText => "";

        public virtual CommandUndoSupport UndoSupport => CommandUndoSupport.Supported;

        protected internal abstract bool Execute();
    }

    internal sealed class ActionCommand : Command
    {
        private readonly string _text;
        private readonly CommandUndoSupport _undo;
        private readonly Action _action;

        internal ActionCommand(IWorkbook workbook, string text, CommandUndoSupport undo, Action action) : base(workbook)
        {
            _text = text; _undo = undo; _action = action;
        }

        public override string DisplayText => _text;
        public override CommandUndoSupport UndoSupport => _undo;

        protected internal override bool Execute() { _action(); return true; }
    }

    public sealed class CommandManager
    {
        private readonly Book _book;
        private readonly Stack<Tuple<Action, Action>> _undo = new Stack<Tuple<Action, Action>>();
        private readonly Stack<Tuple<Action, Action>> _redo = new Stack<Tuple<Action, Action>>();

        internal CommandManager(Book book) { _book = book; }

        public bool CanUndo => _undo.Count > 0;
        public bool CanRedo => _redo.Count > 0;

        public void Undo() { if (CanUndo) { var e = _undo.Pop(); e.Item1(); _redo.Push(e); } }

        public void Redo() { if (CanRedo) { var e = _redo.Pop(); e.Item2(); _undo.Push(e); } }

        public void Execute(Command command)
        {
            var book = command.Workbook as Book ?? _book;
            if (command.UndoSupport != CommandUndoSupport.Supported || book == null) { command.Execute(); return; }
            byte[] before = book.Snapshot(), after = null;
            try { command.Execute(); }
            finally { book.Touch(); }
            Push(() => { after = book.Snapshot(); book.Restore(before); }, () => book.Restore(after));
        }

        /// <summary>Enters text in a cell as the user typed it, with undo.</summary>
        internal void Edit(Sheet sheet, int row, int column, string text)
        {
            string old = sheet.FormulaAt(row, column);
            sheet.Enter(row, column, text);
            Push(() => sheet.Enter(row, column, old), () => sheet.Enter(row, column, text));
        }

        private void Push(Action undo, Action redo)
        {
            _undo.Push(Tuple.Create(undo, redo));
            _redo.Clear();
        }

        public Command CreateCommandClearContents(IRange range)
        {
            return new ActionCommand(range.Worksheet.Workbook, "Clear Contents", CommandUndoSupport.Supported, range.ClearContents);
        }

        public Command CreateCommandCopy(IRange range)
        {
            return new ActionCommand(range.Worksheet.Workbook, "Copy", CommandUndoSupport.NotSupported, () => Clip.Copy(range));
        }

        public Command CreateCommandPaste(IRange range)
        {
            return new ActionCommand(range.Worksheet.Workbook, "Paste", CommandUndoSupport.Supported, () => Clip.Paste(range, PasteType.All));
        }

        public Command CreateCommandDelete(IRange range, DeleteShiftDirection shiftDirection)
        {
            return new ActionCommand(range.Worksheet.Workbook, "Delete", CommandUndoSupport.Supported, () => range.Delete(shiftDirection));
        }

        public Command CreateCommandInsert(IRange range, InsertShiftDirection shiftDirection)
        {
            return new ActionCommand(range.Worksheet.Workbook, "Insert", CommandUndoSupport.Supported, () => range.Insert(shiftDirection));
        }
    }

    /// <summary>Copy and paste: the clipboard gets the shown text, tab-separated; pasting that same
    /// text back into the workbook copied from pastes the copied cells (formulas and formats) as they
    /// were at the copy, kept on a copy of that workbook so that a cut's clear leaves them; other text
    /// is entered as typed.</summary>
    internal static class Clip
    {
        private static IRange _source;
        private static Book _book;
        private static string _text;

        internal static void Copy(IRange range)
        {
            var r = (Area)range;
            var lines = new List<string>();
            for (int i = r.R1; i <= r.R2; i++)
            {
                var cells = new List<string>();
                for (int j = r.C1; j <= r.C2; j++) cells.Add(r.S.TextAt(i, j));
                lines.Add(string.Join("\t", cells));
            }
            _text = string.Join("\r\n", lines) + "\r\n";
            _book = r.S.Book;
            _source = new Area(new Book(_book.Set, _book.Snapshot(), "").Sheets[r.S.Index], r.R1, r.C1, r.R2, r.C2);
            try { Clipboard.SetText(_text); } catch { }
        }

        internal static void Paste(IRange range, PasteType type)
        {
            string text = null;
            try { if (Clipboard.ContainsText()) text = Clipboard.GetText(); } catch { }
            if (_source != null && ((Area)range).S.Book == _book && (text == null || text == _text)) { _source.Copy(range[0, 0], type, PasteOperation.None, false, false); return; }
            if (string.IsNullOrEmpty(text) || type == PasteType.Formats) return;
            var r = (Area)range;
            var lines = text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
            for (int i = 0; i < lines.Length; i++)
            {
                var cells = lines[i].Split('\t');
                for (int j = 0; j < cells.Length; j++)
                    if (r.R1 + i <= r.S.Book.MaxRow && r.C1 + j <= r.S.Book.MaxColumn) r.S.Enter(r.R1 + i, r.C1 + j, cells[j]);
            }
        }
    }

    public class CellBeginEditEventArgs : EventArgs
    {
        public bool Cancel { get; set; }
    }

    public class CellEndEditEventArgs : EventArgs
    {
    }

    public class RangeSelectionChangedEventArgs : EventArgs
    {
        internal RangeSelectionChangedEventArgs(IRange rangeSelection) { RangeSelection = rangeSelection; }

        public IRange RangeSelection { get; }
    }

    public class ShowErrorEventArgs : EventArgs
    {
        internal ShowErrorEventArgs(string message, string caption) { Message = message; Caption = caption; }

        public string Message { get; set; }
        public string Caption { get; set; }
    }
}
