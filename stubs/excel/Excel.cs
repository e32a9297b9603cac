// Stands in for Excel's object model (Microsoft.Office.Interop.Excel): Application, workbooks,
// worksheets and ranges over a small sheet model (per cell: formula, shown text, alignment), the
// application events, and the RTD engine (Rtd.cs). Only the members the add-in and its host call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Threading;

namespace Microsoft.Office.Interop.Excel
{
    public enum Constants { xlRight = -4152 }
    public enum XlDirection { xlDown = -4121, xlToLeft = -4159, xlToRight = -4161, xlUp = -4162 }
    public enum XlReferenceStyle { xlA1 = 1, xlR1C1 = -4150 }

    public delegate void AppEvents_WorkbookActivateEventHandler(Workbook Wb);
    public delegate void AppEvents_SheetActivateEventHandler(object Sh);
    public delegate void AppEvents_SheetSelectionChangeEventHandler(object Sh, Range Target);
    public delegate void AppEvents_SheetChangeEventHandler(object Sh, Range Target);

    /// <summary>Excel itself. A new one holds workbook "Book1" with "Sheet1" active and $A$1
    /// selected, and captures the current SynchronizationContext: RTD refreshes are posted to it
    /// (or to the thread pool if there is none).</summary>
    public class Application
    {
        internal readonly object Sync = new object();
        internal readonly SynchronizationContext Context = SynchronizationContext.Current;
        internal readonly RtdEngine Engine;

        public Application()
        {
            Engine = new RtdEngine(this);
            Workbooks = new Workbooks(this);
            Workbooks.Add();
        }

        public Workbooks Workbooks { get; }
        public Microsoft.Office.Core.CommandBars CommandBars { get; } = new Microsoft.Office.Core.CommandBars();
        public RTD RTD { get; } = new RTD();
        public Workbook ActiveWorkbook { get; internal set; }
        public Worksheet ActiveSheet => ActiveWorkbook?.ActiveSheet;
        /// <summary>The active sheet's selection (typed Range so that VB binds early).</summary>
        public Range Selection { get { var s = ActiveSheet; lock (Sync) return s?.Sel; } }
        public Range ActiveCell { get { var s = ActiveSheet; lock (Sync) return s?.Act; } }

        public event AppEvents_WorkbookActivateEventHandler WorkbookActivate;
        public event AppEvents_SheetActivateEventHandler SheetActivate;
        public event AppEvents_SheetSelectionChangeEventHandler SheetSelectionChange;
        public event AppEvents_SheetChangeEventHandler SheetChange;

        /// <summary>Calls ServerTerminate on every RTD server started.</summary>
        public void Quit() => Engine.Terminate();

        // Excel ignores a failure in an add-in's event handler; it is written to stderr here.
        static void Fire(string name, Action a)
        {
            try { a(); }
            catch (Exception e) { Console.Error.WriteLine("ExcelStub: " + name + " handler threw " + e); }
        }
        internal void OnWorkbookActivate(Workbook w) => Fire("WorkbookActivate", () => WorkbookActivate?.Invoke(w));
        internal void OnSheetActivate(Worksheet s) => Fire("SheetActivate", () => SheetActivate?.Invoke(s));
        internal void OnSelectionChange(Worksheet s, Range r) => Fire("SheetSelectionChange", () => SheetSelectionChange?.Invoke(s, r));
        internal void OnSheetChange(Worksheet s, Range r) => Fire("SheetChange", () => SheetChange?.Invoke(s, r));
    }

    /// <summary>Application.RTD. ThrottleInterval defaults to 2000 ms as in Excel; it is only
    /// stored (the engine refreshes on every UpdateNotify).</summary>
    public class RTD
    {
        public int ThrottleInterval { get; set; } = 2000;
    }

    static class Util
    {
        internal static bool Missing(object o) => o == null || o is System.Reflection.Missing;
        // Excel's "bad reference" error (0x800A03EC), also raised for bad indexes here.
        internal static COMException Bad() => new COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
        // By name (case ignored) or by 1-based position; notFound is the host's error for a miss.
        internal static T Find<T>(List<T> items, object index, Func<T, string> name, Func<Exception> notFound) where T : class
        {
            T hit = index is string s ? items.FirstOrDefault(t => string.Equals(name(t), s, StringComparison.OrdinalIgnoreCase))
                : !Missing(index) && Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= items.Count ? items[Convert.ToInt32(index) - 1] : null;
            if (hit == null) throw notFound();
            return hit;
        }

        internal static T Find<T>(List<T> items, object index, Func<T, string> name) where T : class
        {
            return Find(items, index, name, () => new COMException("Invalid index.", unchecked((int)0x8002000B)));
        }

        internal static string ColName(int c)
        {
            string s = "";
            for (; c > 0; c = (c - 1) / 26) s = (char)('A' + (c - 1) % 26) + s;
            return s;
        }

        internal static int ColNum(string s)
        {
            int n = 0;
            foreach (char ch in s.ToUpperInvariant())
            {
                if (ch < 'A' || ch > 'Z') throw Util.Bad();
                n = n * 26 + ch - 'A' + 1;
            }
            return n;
        }
    }

    public class Workbooks : IEnumerable
    {
        readonly Application app;
        readonly List<Workbook> list = new List<Workbook>();
        int made;
        internal Workbooks(Application a) { app = a; }

        public int Count => list.Count;
        public Workbook this[object Index] => Util.Find(list, Index, w => w.Name);
        public IEnumerator GetEnumerator() => list.ToArray().GetEnumerator();

        /// <summary>A new "BookN" holding "Sheet1"; it becomes the active workbook.</summary>
        public Workbook Add(object Template = null)
        {
            var w = new Workbook(app, "Book" + ++made);
            list.Add(w);
            w.Activate();
            return w;
        }
    }

    public class Workbook
    {
        internal readonly Application App;
        internal Workbook(Application app, string name)
        {
            App = app;
            Name = name;
            Worksheets = new Sheets(this);
            ActiveSheet = Worksheets.Make();
        }

        public string Name { get; set; }
        public Sheets Worksheets { get; }
        public Worksheet ActiveSheet { get; internal set; }

        /// <summary>Raises WorkbookActivate when the workbook was not already the active one.</summary>
        public void Activate()
        {
            if (App.ActiveWorkbook == this) return;
            App.ActiveWorkbook = this;
            App.OnWorkbookActivate(this);
        }
    }

    public class Sheets : IEnumerable
    {
        readonly Workbook book;
        readonly List<Worksheet> list = new List<Worksheet>();
        int made;
        internal Sheets(Workbook b) { book = b; }

        internal Worksheet Make()
        {
            var s = new Worksheet(book, "Sheet" + ++made);
            list.Add(s);
            return s;
        }

        public int Count => list.Count;
        public Worksheet this[object Index] => Util.Find(list, Index, s => s.Name);
        public IEnumerator GetEnumerator() => list.ToArray().GetEnumerator();

        /// <summary>A new "SheetN" at the end; it becomes the active sheet (SheetActivate).</summary>
        public Worksheet Add()
        {
            var s = Make();
            s.Activate();
            return s;
        }
    }

    internal sealed class Cell
    {
        public Worksheet Sheet;
        public int Row, Col;
        public string Formula = "", Text = "";
        public object Align;
        public Topic Topic;
    }

    public class Worksheet
    {
        internal const int MaxRows = 1048576, MaxCols = 16384;
        internal readonly Workbook Book;
        internal readonly Dictionary<long, Cell> Map = new Dictionary<long, Cell>();
        internal Range Sel, Act;

        internal Worksheet(Workbook book, string name)
        {
            Book = book;
            Name = name;
            Sel = Act = new Range(this, 1, 1, 1, 1);
        }

        internal Application App => Book.App;
        internal object Sync => Book.App.Sync;
        static long Key(int r, int c) => ((long)r << 16) | (uint)c;

        public string Name { get; set; }
        /// <summary>Every cell of the sheet; Cells(row, column) is one cell.</summary>
        public Range Cells => new Range(this, 1, 1, MaxRows, MaxCols);

        /// <summary>"A1", "$A$1", "a1", "A1:C5", "$A$3:$C$6", "3:5", "A:C"; Cell2 (an address or a
        /// Range) extends it to the box around both. Anything else throws COMException.</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            Range a = Cell1 as Range ?? Parse(Cell1 as string);
            if (Util.Missing(Cell2)) return a;
            Range b = Cell2 as Range ?? Parse(Cell2 as string);
            return new Range(this, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2));
        }

        /// <summary>The box around every cell with content or alignment; $A$1 on an empty sheet.</summary>
        public Range UsedRange
        {
            get
            {
                lock (Sync)
                {
                    if (Map.Count == 0) return new Range(this, 1, 1, 1, 1);
                    var v = Map.Values;
                    return new Range(this, v.Min(c => c.Row), v.Min(c => c.Col), v.Max(c => c.Row), v.Max(c => c.Col));
                }
            }
        }

        /// <summary>Activates the workbook first if needed; raises SheetActivate when the sheet
        /// changes.</summary>
        public void Activate()
        {
            Book.Activate();
            if (Book.ActiveSheet == this) return;
            Book.ActiveSheet = this;
            App.OnSheetActivate(this);
        }

        static readonly Regex Part = new Regex(@"^(?:\$?([A-Za-z]{1,3}))?(?:\$?([0-9]{1,7}))?$");

        static bool ParsePart(string s, out int r, out int c)
        {
            r = c = 0;
            var m = Part.Match(s);
            if (!m.Success) return false;
            if (m.Groups[1].Success) c = Util.ColNum(m.Groups[1].Value);
            if (m.Groups[2].Success) r = int.Parse(m.Groups[2].Value);
            return (m.Groups[1].Success || m.Groups[2].Success) && c <= MaxCols && r <= MaxRows
                && (!m.Groups[2].Success || r >= 1);
        }

        Range Parse(string address)
        {
            if (address == null) throw Util.Bad();
            string[] p = address.Split(':');
            if (p.Length > 2 || !ParsePart(p[0], out int r1, out int c1)) throw Util.Bad();
            int r2 = r1, c2 = c1;
            if (p.Length == 2 && !ParsePart(p[1], out r2, out c2)) throw Util.Bad();
            bool cell1 = r1 > 0 && c1 > 0, cell2 = r2 > 0 && c2 > 0;
            if (cell1 && cell2) { }
            else if (p.Length == 2 && c1 == 0 && c2 == 0) { c1 = 1; c2 = MaxCols; }      // rows "3:5"
            else if (p.Length == 2 && r1 == 0 && r2 == 0) { r1 = 1; r2 = MaxRows; }      // columns "A:C"
            else throw Util.Bad();
            return new Range(this, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2));
        }

        internal Cell Peek(int r, int c) { lock (Sync) return Map.TryGetValue(Key(r, c), out var x) ? x : null; }

        Cell Take(int r, int c)
        {
            lock (Sync)
            {
                if (!Map.TryGetValue(Key(r, c), out var x)) Map[Key(r, c)] = x = new Cell { Sheet = this, Row = r, Col = c };
                return x;
            }
        }

        void Prune(Cell x)
        {
            if (x.Formula.Length == 0 && x.Align == null && x.Topic == null && Map.TryGetValue(Key(x.Row, x.Col), out var y) && y == x)
                Map.Remove(Key(x.Row, x.Col));
        }

        /// <summary>Writes a formula: the engine works out the text (binding RTD topics), then
        /// SheetChange is raised for the cell.</summary>
        internal void Write(int r, int c, string formula)
        {
            formula = formula ?? "";
            Cell x = Take(r, c);
            string text = App.Engine.Bind(x, formula);
            lock (Sync) { x.Formula = formula; x.Text = text; Prune(x); r = x.Row; c = x.Col; }
            App.OnSheetChange(this, new Range(this, r, c, r, c));
        }

        /// <summary>A refreshed RTD value, shown only if the cell still holds that topic.</summary>
        internal void Show(Cell x, Topic t, string text)
        {
            int r, c;
            lock (Sync) { if (x.Topic != t) return; x.Text = text; r = x.Row; c = x.Col; }
            App.OnSheetChange(this, new Range(this, r, c, r, c));
        }

        internal void SetAlign(int r, int c, object value)
        {
            lock (Sync) { var x = Take(r, c); x.Align = value; Prune(x); }
        }

        internal void Insert(Range at, bool right)
        {
            int n = right ? at.C2 - at.C1 + 1 : at.R2 - at.R1 + 1;
            lock (Sync)
            {
                var moved = Map.Values.Where(x => right ? x.Col >= at.C1 && x.Row >= at.R1 && x.Row <= at.R2
                                                        : x.Row >= at.R1 && x.Col >= at.C1 && x.Col <= at.C2).ToList();
                foreach (var x in moved) Map.Remove(Key(x.Row, x.Col));
                foreach (var x in moved)
                {
                    if (right) x.Col += n; else x.Row += n;
                    if (x.Row <= MaxRows && x.Col <= MaxCols) Map[Key(x.Row, x.Col)] = x;
                }
            }
            App.OnSheetChange(this, at);
        }

        internal void Select(Range r)
        {
            if (App.ActiveSheet != this) throw Util.Bad();   // as Excel: only on the active sheet
            lock (Sync) { Sel = r; Act = new Range(this, r.R1, r.C1, r.R1, r.C1); }
            App.OnSelectionChange(this, r);
        }
    }

    /// <summary>A block of cells R1..R2 x C1..C2 of one sheet. Reading Text, Formula,
    /// HorizontalAlignment reads the top-left cell; writing writes every cell.</summary>
    public class Range : IEnumerable
    {
        internal readonly Worksheet Ws;
        internal readonly int R1, C1, R2, C2;

        internal Range(Worksheet ws, int r1, int c1, int r2, int c2)
        {
            if (r1 < 1 || c1 < 1 || r2 > Worksheet.MaxRows || c2 > Worksheet.MaxCols) throw Util.Bad();
            Ws = ws; R1 = r1; C1 = c1; R2 = r2; C2 = c2;
        }

        bool WholeRows => C1 == 1 && C2 == Worksheet.MaxCols;
        bool WholeCols => R1 == 1 && R2 == Worksheet.MaxRows;

        public Worksheet Worksheet => Ws;
        public int Row => R1;
        public int Column => C1;
        public string Text => Ws.Peek(R1, C1)?.Text ?? "";

        public string Formula
        {
            get => Ws.Peek(R1, C1)?.Formula ?? "";
            set { foreach (var p in Each()) Ws.Write(p[0], p[1], value); }
        }

        /// <summary>1 (general) until set; Excel.Constants.xlRight is what the add-in sets.</summary>
        public object HorizontalAlignment
        {
            get => Ws.Peek(R1, C1)?.Align ?? 1;
            set { foreach (var p in Each()) Ws.SetAlign(p[0], p[1], value); }
        }

        public Range EntireRow => new Range(Ws, R1, 1, R2, Worksheet.MaxCols);
        /// <summary>The same cells taken as rows: their Count is the number of rows, as in Excel.</summary>
        public Range Rows => new Range(Ws, R1, C1, R2, C2) { byRows = true };
        public int Count => byRows ? R2 - R1 + 1 : (R2 - R1 + 1) * (C2 - C1 + 1);
        bool byRows;
        /// <summary>The same range; Cells(row, column) then counts from its top-left.</summary>
        public Range Cells => this;

        /// <summary>Cells(row, column) relative to the top-left (may reach past the range, as in
        /// Excel); with one argument, the n-th cell counting along rows.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int r, c;
                if (Util.Missing(ColumnIndex))
                {
                    int i = Convert.ToInt32(RowIndex) - 1, w = C2 - C1 + 1;
                    r = R1 + i / w; c = C1 + i % w;
                }
                else
                {
                    r = R1 + Convert.ToInt32(RowIndex) - 1;
                    c = C1 + (ColumnIndex is string s ? Util.ColNum(s) : Convert.ToInt32(ColumnIndex)) - 1;
                }
                return new Range(Ws, r, c, r, c);
            }
        }

        public Range Offset(object RowOffset = null, object ColumnOffset = null)
        {
            int dr = Util.Missing(RowOffset) ? 0 : Convert.ToInt32(RowOffset);
            int dc = Util.Missing(ColumnOffset) ? 0 : Convert.ToInt32(ColumnOffset);
            return new Range(Ws, R1 + dr, C1 + dc, R2 + dr, C2 + dc);
        }

        /// <summary>Inserts blank cells here, shifting the rest down (whole rows for an EntireRow
        /// range) or, with XlDirection.xlToRight, to the right. RTD topics move with their cells.
        /// Raises SheetChange for this range, as Excel does.</summary>
        public object Insert(object Shift = null, object CopyOrigin = null)
        {
            bool right = !WholeRows && (WholeCols || (!Util.Missing(Shift) && Convert.ToInt32(Shift) == (int)XlDirection.xlToRight));
            Ws.Insert(this, right);
            return true;
        }

        /// <summary>Sets Selection (and ActiveCell to the top-left) and raises SheetSelectionChange.
        /// Throws on a sheet that is not active, as Excel does.</summary>
        public object Select()
        {
            Ws.Select(this);
            return true;
        }

        /// <summary>Absolute A1 text by default: "$A$1", "$A$3:$C$6", whole rows "$3:$3", whole
        /// columns "$A:$A". The add-in asks only for A1 references to this sheet, so ReferenceStyle,
        /// External and RelativeTo are taken and not used.</summary>
        public string Address(object RowAbsolute = null, object ColumnAbsolute = null,
                              XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1,
                              object External = null, object RelativeTo = null)
        {
            bool ra = Util.Missing(RowAbsolute) || Convert.ToBoolean(RowAbsolute);
            bool ca = Util.Missing(ColumnAbsolute) || Convert.ToBoolean(ColumnAbsolute);
            Func<int, int, string> at = (r, c) => (c > 0 ? (ca ? "$" : "") + Util.ColName(c) : "") + (r > 0 ? (ra ? "$" : "") + r : "");
            return WholeRows ? at(R1, 0) + ":" + at(R2, 0)
                 : WholeCols ? at(0, C1) + ":" + at(0, C2)
                 : R1 == R2 && C1 == C2 ? at(R1, C1) : at(R1, C1) + ":" + at(R2, C2);
        }

        /// <summary>Every cell, row by row.</summary>
        public IEnumerator GetEnumerator()
        {
            foreach (var p in Each()) yield return new Range(Ws, p[0], p[1], p[0], p[1]);
        }

        IEnumerable<int[]> Each()
        {
            for (int r = R1; r <= R2; r++)
                for (int c = C1; c <= C2; c++) yield return new[] { r, c };
        }
    }
}
