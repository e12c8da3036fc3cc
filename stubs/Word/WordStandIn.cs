// STAND-IN for Microsoft Word's interop assembly (Microsoft.Office.Interop.Word), which is not on
// this machine. It holds only the members welleRio calls (CalreTia's MinITTabControl, MelleTo's frmMain
// and frmWelleRioReports) and keeps the text the code types: paragraphs, and tables as
// rows of cells. Enum values are Word's own.
//
// Output: when Application.Visible is set to True, every document of that Word instance is written
// (UTF-8) to <folder>/word-<n>.txt, where <folder> is the environment variable WELLERIO_OFFICE_OUT
// (default: <system temp>/office-out) and <n> is the first free number there; a document keeps its
// file if it is written again. File layout, one line each:
//   [header]          then the page header's blocks
//   [body]            then the main text's blocks
//   a paragraph       its text (text typed with line breaks gives one line per break)
//   [table] ... [/table]   a table; between them one line per row, cells separated by a TAB;
//                     paragraphs inside one cell are joined by " ¶ ", a table inside a cell is
//                     written as [table: cell | cell || next row ...]
//   [page break]      a page break
//   [picture: <file>] an inserted picture (inside the paragraph's text)
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Microsoft.Office.Interop.Word
{
    public enum WdUnits { wdCharacter = 1, wdLine = 5, wdCell = 12 }
    public enum WdParagraphAlignment { wdAlignParagraphLeft = 0, wdAlignParagraphCenter = 1, wdAlignParagraphRight = 2 }
    public enum WdCellVerticalAlignment { wdCellAlignVerticalTop = 0, wdCellAlignVerticalCenter = 1 }
    public enum WdBorderType { wdBorderTop = -1, wdBorderLeft = -2, wdBorderBottom = -3, wdBorderRight = -4, wdBorderHorizontal = -5, wdBorderVertical = -6 }
    public enum WdLineStyle { wdLineStyleNone = 0, wdLineStyleSingle = 1 }
    public enum WdLineWidth { wdLineWidth025pt = 2, wdLineWidth050pt = 4, wdLineWidth075pt = 6, wdLineWidth100pt = 8, wdLineWidth150pt = 12, wdLineWidth225pt = 18, wdLineWidth300pt = 24, wdLineWidth450pt = 36, wdLineWidth600pt = 48 }
    public enum WdColor { wdColorBlack = 0, wdColorGray25 = 12632256, wdColorGray15 = 14277081, wdColorGray10 = 15132390, wdColorWhite = 16777215 }
    public enum WdSeekView { wdSeekMainDocument = 0, wdSeekCurrentPageHeader = 9 }
    public enum WdBreakType { wdPageBreak = 7 }
    public enum WdToggleVariant { wdFalse = 0, wdTrue = -1 }
    public enum WdUnderline { wdUnderlineNone = 0, wdUnderlineSingle = 1 }
    public enum WdOrientation { wdOrientPortrait = 0, wdOrientLandscape = 1 }
    public enum WdSaveOptions { wdDoNotSaveChanges = 0 }

    /// <summary>Word itself. Both New Application() and New ApplicationClass() start an instance.</summary>
    public class Application
    {
        private bool _visible;

        public Application()
        {
            Documents = new Documents(this);
            Selection = new Selection();
        }

        public Documents Documents { get; private set; }
        public Selection Selection { get; private set; }

        public Document ActiveDocument
        {
            get
            {
                if (Documents.Active == null) throw Errors.NoDocument();
                return Documents.Active;
            }
        }

        public Window ActiveWindow { get { return ActiveDocument.ActiveWindow; } }

        /// <summary>Showing Word writes each of its documents to the output folder.</summary>
        public bool Visible
        {
            get { return _visible; }
            set
            {
                _visible = value;
                if (value) foreach (Document d in Documents.All) d.WriteOut();
            }
        }

        /// <summary>Ends the instance: its documents are closed unwritten, whatever SaveChanges says.</summary>
        public void Quit(object SaveChanges = null)
        {
            Documents.All.Clear();
            Documents.Active = null;
        }
    }

    public class ApplicationClass : Application { }

    public class Documents
    {
        private readonly Application _app;
        internal readonly List<Document> All = new List<Document>();
        internal Document Active;

        internal Documents(Application app) { _app = app; }

        /// <summary>Adds a blank document, makes it active and puts the selection at its start.</summary>
        public Document Add()
        {
            var doc = new Document(_app);
            All.Add(doc);
            Active = doc;
            _app.Selection.MoveTo(doc.Main, (Para)doc.Main.Blocks[0]);
            return doc;
        }
    }

    public class Document
    {
        internal readonly Container Main = new Container();
        internal readonly Container Header = new Container();
        private string _file;

        internal Document(Application app)
        {
            Main.Blocks.Add(new Para());
            Header.Blocks.Add(new Para());
            PageSetup = new PageSetup();
            ActiveWindow = new Window(app, this);
        }

        public PageSetup PageSetup { get; private set; }
        public Window ActiveWindow { get; private set; }

        internal void WriteOut()
        {
            if (_file == null) _file = OfficeOut.NewFile("word");
            var sb = new StringBuilder();
            sb.Append("[header]\n");
            Header.Render(sb);
            sb.Append("[body]\n");
            Main.Render(sb);
            File.WriteAllText(_file, sb.ToString(), new UTF8Encoding(false));
        }
    }

    /// <summary>
    /// Margins and orientation are only stored. Nothing reads them, so the written file shows no
    /// page layout, whereas Word lays out the pages with them.
    /// </summary>
    public class PageSetup
    {
        public float LeftMargin { get; set; }
        public float TopMargin { get; set; }
        public float RightMargin { get; set; }
        public float BottomMargin { get; set; }
        public WdOrientation Orientation { get; set; }
    }

    public class Window
    {
        internal Window(Application app, Document doc) { ActivePane = new Pane(app, doc); }
        public Pane ActivePane { get; private set; }
    }

    public class Pane
    {
        internal Pane(Application app, Document doc) { View = new View(app, doc); }
        public View View { get; private set; }
    }

    public class View
    {
        private readonly Application _app;
        private readonly Document _doc;
        private WdSeekView _seek;

        internal View(Application app, Document doc) { _app = app; _doc = doc; Zoom = new Zoom(); }

        public Zoom Zoom { get; private set; }

        /// <summary>Switches the selection between the page header and the main text.</summary>
        public WdSeekView SeekView
        {
            get { return _seek; }
            set
            {
                _seek = value;
                Container story = value == WdSeekView.wdSeekCurrentPageHeader ? _doc.Header : _doc.Main;
                _app.Selection.MoveTo(story, story.LastPara());
            }
        }
    }

    public class Zoom
    {
        public int Percentage { get; set; }
    }

    /// <summary>The insertion point: a paragraph in the main text, the header or a table cell.</summary>
    public class Selection
    {
        internal Container Where;
        internal Para At;

        internal Selection()
        {
            Font = new Font();
            ParagraphFormat = new ParagraphFormat();
            Shading = new Shading();
            Tables = new Tables(this);
            InlineShapes = new InlineShapes(this);
        }

        public Font Font { get; private set; }
        public ParagraphFormat ParagraphFormat { get; private set; }
        public Shading Shading { get; private set; }
        public Tables Tables { get; private set; }
        public InlineShapes InlineShapes { get; private set; }
        public Range Range { get { Check(); return new Range(Where, At, null); } }

        internal void MoveTo(Container where, Para at) { Where = where; At = at; }

        private void Check() { if (Where == null) throw Errors.NoDocument(); }

        private CellBox InCell()
        {
            Check();
            var cell = Where as CellBox;
            if (cell == null) throw Errors.NotInTable();
            return cell;
        }

        public void TypeText(string Text)
        {
            Check();
            string[] parts = (Text ?? "").Replace("\r\n", "\r").Replace('\n', '\r').Split('\r');
            At.Text.Append(parts[0]);
            for (int i = 1; i < parts.Length; i++)
            {
                TypeParagraph();
                At.Text.Append(parts[i]);
            }
        }

        public void TypeParagraph()
        {
            Check();
            var p = new Para();
            Where.Blocks.Insert(Where.Blocks.IndexOf(At) + 1, p);
            At = p;
        }

        /// <summary>
        /// The Type argument is ignored, and every call adds a page break. Word inserts other kinds
        /// of break for other WdBreakType values.
        /// </summary>
        public void InsertBreak(WdBreakType Type)
        {
            Check();
            var brk = new Para { PageBreak = true };
            var next = new Para();
            int i = Where.Blocks.IndexOf(At);
            Where.Blocks.Insert(i + 1, brk);
            Where.Blocks.Insert(i + 2, next);
            At = next;
        }

        /// <summary>By cell: to the next cell; from the last cell of a table a new row is added.</summary>
        public int MoveRight(WdUnits Unit = WdUnits.wdCharacter, int Count = 1)
        {
            Check();
            // Only wdCell moves the insertion point. Any other unit returns 0 and leaves it where
            // it is, whereas Word moves by characters and the other units too.
            if (Unit != WdUnits.wdCell) return 0;
            var cell = Where as CellBox;
            if (cell == null) return 0;
            for (int n = 0; n < Count; n++)
            {
                Table t = cell.Table;
                int r, c;
                t.Find(cell, out r, out c);
                if (c + 1 < t.Grid[r].Count) cell = t.Grid[r][c + 1];
                else if (r + 1 < t.Grid.Count) cell = t.Grid[r + 1][0];
                else cell = t.AddRow()[0];
            }
            MoveTo(cell, cell.LastPara());
            return Count;
        }

        /// <summary>By line: to the next paragraph of a cell, the next row, or out below the table.</summary>
        public int MoveDown(WdUnits Unit = WdUnits.wdLine, int Count = 1)
        {
            Check();
            int moved = 0;
            // The Unit argument is ignored. Each step moves one block, meaning one paragraph or
            // into a table, whereas Word's wdLine moves one displayed line.
            for (int n = 0; n < Count; n++)
            {
                int i = Where.Blocks.IndexOf(At);
                if (i + 1 < Where.Blocks.Count)
                {
                    IBlock next = Where.Blocks[i + 1];
                    var t = next as Table;
                    if (t != null) MoveTo(t.Grid[0][0], t.Grid[0][0].FirstPara());
                    else At = (Para)next;
                }
                else
                {
                    var cell = Where as CellBox;
                    if (cell == null) break;
                    Table t = cell.Table;
                    int r, c;
                    t.Find(cell, out r, out c);
                    if (r + 1 < t.Grid.Count) MoveTo(t.Grid[r + 1][c], t.Grid[r + 1][c].FirstPara());
                    else MoveTo(t.Parent, t.Parent.ParaAfter(t));
                }
                moved++;
            }
            return moved;
        }

        /// <summary>Selects the row of the insertion point; typing then goes to its first cell.</summary>
        public void SelectRow()
        {
            CellBox cell = InCell();
            int r, c;
            cell.Table.Find(cell, out r, out c);
            CellBox first = cell.Table.Grid[r][0];
            MoveTo(first, first.FirstPara());
        }

        /// <summary>
        /// This only checks that the insertion point is in a table. Nothing is selected and the
        /// position stays the same, whereas Word selects the whole cell.
        /// </summary>
        public void SelectCell() { InCell(); }
    }

    /// <summary>
    /// Font, paragraph format and shading values are only kept here. Nothing reads them, so the
    /// written text carries no formatting, whereas Word applies them to the text typed next.
    /// </summary>
    public class Font
    {
        public string Name { get; set; }
        public int Bold { get; set; }
        public float Size { get; set; }
        public WdUnderline Underline { get; set; }
    }

    public class ParagraphFormat
    {
        public WdParagraphAlignment Alignment { get; set; }
        public float LineSpacing { get; set; }
        public float SpaceBefore { get; set; }
        public float SpaceAfter { get; set; }
    }

    public class Shading
    {
        public WdColor BackgroundPatternColor { get; set; }
    }

    public class InlineShapes
    {
        private readonly Selection _sel;
        internal InlineShapes(Selection sel) { _sel = sel; }

        /// <summary>Puts the picture at the insertion point; the file must exist, as in Word.</summary>
        public InlineShape AddPicture(string FileName, object LinkToFile = null, object SaveWithDocument = null)
        {
            if (!File.Exists(FileName)) throw new COMException("The file " + FileName + " cannot be found.");
            _sel.TypeText("[picture: " + FileName + "]");
            return new InlineShape();
        }
    }

    public class InlineShape { }

    /// <summary>A position in the text, or a whole table.</summary>
    public class Range
    {
        internal readonly Container Where;
        internal readonly Para At;
        private readonly Table _table;

        internal Range(Container where, Para at, Table table) { Where = where; At = at; _table = table; }

        public Cells Cells
        {
            get
            {
                if (_table == null) throw Errors.NotInTable();
                return _table.CellFormat;
            }
        }
    }

    /// <summary>Selection.Tables: Item(1) is the table holding the insertion point.</summary>
    public class Tables
    {
        private readonly Selection _sel;
        internal Tables(Selection sel) { _sel = sel; }

        public Table this[int Index]
        {
            get
            {
                var cell = _sel.Where as CellBox;
                if (cell == null || Index != 1) throw Errors.NoMember();
                return cell.Table;
            }
        }

        /// <summary>Inserts a table at the range; the insertion point goes to its first cell.</summary>
        public Table Add(Range Range, int NumRows, int NumColumns)
        {
            if (NumRows < 1 || NumColumns < 1) throw Errors.OutOfRange();
            Container where = Range.Where;
            var table = new Table(where, NumColumns);
            for (int r = 0; r < NumRows; r++) table.AddRow();
            int i = where.Blocks.IndexOf(Range.At);
            if (Range.At.Text.Length == 0)
            {
                where.Blocks.Insert(i, table);        // the empty paragraph stays below the table
            }
            else
            {
                where.Blocks.Insert(i + 1, table);
                where.Blocks.Insert(i + 2, new Para());
            }
            _sel.MoveTo(table.Grid[0][0], table.Grid[0][0].FirstPara());
            return table;
        }
    }

    public class Table : IBlock
    {
        internal readonly Container Parent;
        internal readonly List<List<CellBox>> Grid = new List<List<CellBox>>();
        private readonly int _columns;
        private readonly Dictionary<WdBorderType, Border> _borders = new Dictionary<WdBorderType, Border>();

        internal Table(Container parent, int columns)
        {
            Parent = parent;
            _columns = columns;
            Columns = new Columns(columns);
            Rows = new Rows(this);
            CellFormat = new Cells();
        }

        internal readonly Cells CellFormat;

        public Columns Columns { get; private set; }
        public Rows Rows { get; private set; }
        public Range Range { get { return new Range(Parent, null, this); } }

        /// <summary>
        /// The same Border object comes back for each border type of a table. Its style, colour and
        /// width are never written out, unlike in Word, which draws them.
        /// </summary>
        public Borders Borders { get { return new Borders(_borders); } }

        internal List<CellBox> AddRow()
        {
            var row = new List<CellBox>();
            for (int c = 0; c < _columns; c++) row.Add(new CellBox(this));
            Grid.Add(row);
            return row;
        }

        internal void Find(CellBox cell, out int row, out int col)
        {
            for (row = 0; row < Grid.Count; row++)
            {
                col = Grid[row].IndexOf(cell);
                if (col >= 0) return;
            }
            throw Errors.NoMember();
        }

        void IBlock.Render(StringBuilder sb, bool inline)
        {
            if (inline)
            {
                sb.Append("[table: ");
                for (int r = 0; r < Grid.Count; r++)
                {
                    if (r > 0) sb.Append(" || ");
                    for (int c = 0; c < Grid[r].Count; c++)
                    {
                        if (c > 0) sb.Append(" | ");
                        Grid[r][c].RenderInline(sb);
                    }
                }
                sb.Append(']');
                return;
            }
            sb.Append("[table]\n");
            foreach (List<CellBox> row in Grid)
            {
                for (int c = 0; c < row.Count; c++)
                {
                    if (c > 0) sb.Append('\t');
                    row[c].RenderInline(sb);
                }
                sb.Append('\n');
            }
            sb.Append("[/table]\n");
        }
    }

    public class Columns
    {
        private readonly List<Column> _items = new List<Column>();
        internal Columns(int count) { for (int i = 0; i < count; i++) _items.Add(new Column()); }

        public Column this[int Index]
        {
            get
            {
                if (Index < 1 || Index > _items.Count) throw Errors.NoMember();
                return _items[Index - 1];
            }
        }
    }

    public class Column
    {
        public float PreferredWidth { get; set; }
    }

    public class Rows
    {
        private readonly Table _table;
        private readonly List<Row> _rows = new List<Row>();
        internal Rows(Table table) { _table = table; }

        public int Count { get { return _table.Grid.Count; } }

        public Row this[int Index]
        {
            get
            {
                if (Index < 1 || Index > _table.Grid.Count) throw Errors.NoMember();
                while (_rows.Count < Index) _rows.Add(new Row());
                return _rows[Index - 1];
            }
        }
    }

    public class Row
    {
        /// <summary>
        /// Row objects are kept apart from the table's cells, and their shading never reaches the
        /// written file. In Word it colours the row.
        /// </summary>
        public Row() { Shading = new Shading(); }
        public Shading Shading { get; private set; }
    }

    /// <summary>Format of all cells of a table (Table.Range.Cells).</summary>
    public class Cells
    {
        public WdCellVerticalAlignment VerticalAlignment { get; set; }
        public float Height { get; set; }
    }

    public class Borders
    {
        private readonly Dictionary<WdBorderType, Border> _borders;
        internal Borders(Dictionary<WdBorderType, Border> borders) { _borders = borders; }

        public Border this[WdBorderType Index]
        {
            get
            {
                Border b;
                if (!_borders.TryGetValue(Index, out b)) _borders[Index] = b = new Border();
                return b;
            }
        }
    }

    public class Border
    {
        private WdLineWidth _width = WdLineWidth.wdLineWidth050pt;

        public WdLineStyle LineStyle { get; set; }
        public WdColor Color { get; set; }

        /// <summary>Word accepts only its line widths (2..48 eighths of a point).</summary>
        public WdLineWidth LineWidth
        {
            get { return _width; }
            set
            {
                if (!Enum.IsDefined(typeof(WdLineWidth), value)) throw Errors.OutOfRange();
                _width = value;
            }
        }
    }

    // ---- the document model behind the stand-in (not part of Word's surface) ----

    internal interface IBlock
    {
        void Render(StringBuilder sb, bool inline);
    }

    internal class Para : IBlock
    {
        internal readonly StringBuilder Text = new StringBuilder();
        internal bool PageBreak;

        public void Render(StringBuilder sb, bool inline)
        {
            sb.Append(PageBreak ? "[page break]" : Text.ToString());
            if (!inline) sb.Append('\n');
        }
    }

    internal class Container
    {
        internal readonly List<IBlock> Blocks = new List<IBlock>();

        internal Para FirstPara()
        {
            foreach (IBlock b in Blocks) if (b is Para) return (Para)b;
            var p = new Para();
            Blocks.Add(p);
            return p;
        }

        internal Para LastPara()
        {
            for (int i = Blocks.Count - 1; i >= 0; i--) if (Blocks[i] is Para) return (Para)Blocks[i];
            var p = new Para();
            Blocks.Add(p);
            return p;
        }

        internal Para ParaAfter(IBlock b)
        {
            int i = Blocks.IndexOf(b);
            if (i + 1 < Blocks.Count && Blocks[i + 1] is Para) return (Para)Blocks[i + 1];
            var p = new Para();
            Blocks.Insert(i + 1, p);
            return p;
        }

        internal void Render(StringBuilder sb)
        {
            foreach (IBlock b in Blocks) b.Render(sb, false);
        }
    }

    internal class CellBox : Container
    {
        internal readonly Table Table;
        internal CellBox(Table table) { Table = table; Blocks.Add(new Para()); }

        internal void RenderInline(StringBuilder sb)
        {
            for (int i = 0; i < Blocks.Count; i++)
            {
                if (i > 0) sb.Append(" \u00b6 ");
                Blocks[i].Render(sb, true);
            }
        }
    }

    internal static class Errors
    {
        internal static COMException NoDocument() { return new COMException("This command is not available because no document is open."); }
        internal static COMException NotInTable() { return new COMException("This method or property is not available because some or all of the object does not refer to a table."); }
        internal static COMException NoMember() { return new COMException("The requested member of the collection does not exist."); }
        internal static COMException OutOfRange() { return new COMException("One of the values passed to this method or property is out of range."); }
    }
}
