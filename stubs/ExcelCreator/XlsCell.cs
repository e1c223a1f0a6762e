// Stand-in for ExcelCreator6.XlsCell of the ExcelCreator 6 spreadsheet library (AdvanceSoftware):
// a cell or range of one sheet, as XlsxCreator.Pos/Cell return it, with 0-based indexes.
using System.Linq;
using OfficeOpenXml;

namespace ExcelCreator6
{
    public class XlsCell
    {
        private readonly XlsxCreator _creator;
        private readonly ExcelWorksheet _sheet;
        // 1-based, as EPPlus counts.
        private readonly int _row1, _col1, _row2, _col2;

        internal XlsCell(XlsxCreator creator, ExcelWorksheet sheet, int col1, int row1, int col2, int row2)
        {
            _creator = creator;
            _sheet = sheet;
            _col1 = col1 + 1;
            _row1 = row1 + 1;
            _col2 = col2 + 1;
            _row2 = row2 + 1;
        }

        internal XlsxCreator Creator { get { return _creator; } }
        internal ExcelWorksheet Sheet { get { return _sheet; } }
        internal int Row1 { get { return _row1; } }
        internal int Col1 { get { return _col1; } }
        internal int Row2 { get { return _row2; } }
        internal int Col2 { get { return _col2; } }

        internal ExcelRange Range
        {
            get { return _sheet.Cells[_row1, _col1, _row2, _col2]; }
        }

        /// <summary>Value of the first cell; an empty cell reads "". An enum value is stored as its number.</summary>
        public object Value
        {
            get { return _sheet.Cells[_row1, _col1].Value ?? ""; }
            set { Range.Value = value is System.Enum ? System.Convert.ToDouble(value) : value; }
        }

        /// <summary>Text of the first cell as shown.</summary>
        public string Str
        {
            get { return _sheet.Cells[_row1, _col1].Text; }
        }

        /// <summary>Height of the first row in points; setting it sets every row of the range.</summary>
        public double RowHeight
        {
            get { return _sheet.Row(_row1).Height; }
            set
            {
                for (int r = _row1; r <= _row2; r++)
                {
                    _sheet.Row(r).Height = value;
                }
            }
        }

        /// <summary>Width of the first column in characters.</summary>
        public double ColWidth
        {
            get { return _sheet.Column(_col1).Width; }
        }

        /// <summary>A page break before the cell's row, and before its column when that is not the first.</summary>
        public bool Break
        {
            set
            {
                if (_row1 > 1)
                {
                    _sheet.Row(_row1 - 1).PageBreak = value;
                }
                if (_col1 > 1)
                {
                    _sheet.Column(_col1 - 1).PageBreak = value;
                }
            }
        }

        public XlsCellAttr Attr
        {
            get { return new XlsCellAttr(this); }
        }

        public ExcelCreator.XlsDrawing Drawing
        {
            get { return new ExcelCreator.XlsDrawing(this); }
        }

        /// <summary>Remembers the range for the next Paste.</summary>
        public void Copy()
        {
            _creator.Copied = Range;
        }

        /// <summary>Pastes the remembered range (values, formulas, styles, merges) at this cell.</summary>
        public void Paste()
        {
            ExcelRange source = _creator.Copied;
            if (source == null)
            {
                return;
            }
            int rows = source.End.Row - source.Start.Row;
            int cols = source.End.Column - source.Start.Column;
            // EPPlus copies no merge that a row deletion has moved: each one lying within the source is made here if missing.
            ExcelAddressBase[] merges = source.Worksheet.MergedCells.Where(m => m != null).Select(m => new ExcelAddressBase(m))
                .Where(a => a.Start.Row >= source.Start.Row && a.End.Row <= source.End.Row && a.Start.Column >= source.Start.Column && a.End.Column <= source.End.Column).ToArray();
            Unmerge(_sheet, _row1, _col1, _row1 + rows, _col1 + cols);
            source.Copy(_sheet.Cells[_row1, _col1]);
            foreach (ExcelAddressBase a in merges)
            {
                ExcelRange target = _sheet.Cells[a.Start.Row - source.Start.Row + _row1, a.Start.Column - source.Start.Column + _col1, a.End.Row - source.Start.Row + _row1, a.End.Column - source.Start.Column + _col1];
                if (!_sheet.MergedCells.Contains(target.Address)) target.Merge = true;
            }
        }

        /// <summary>Clears the values of the range.</summary>
        public void Clear(xlClearMode mode)
        {
            Range.Value = null;
        }

        /// <summary>Clears values and formatting of the range.</summary>
        public void Clear()
        {
            Range.Clear();
        }

        /// <summary>Undoes every merge that overlaps the area, as pasting or merging over it does in Excel.</summary>
        internal static void Unmerge(ExcelWorksheet sheet, int row1, int col1, int row2, int col2)
        {
            foreach (string address in sheet.MergedCells.ToArray())
            {
                if (address == null)
                {
                    continue;
                }
                ExcelAddressBase a = new ExcelAddressBase(address);
                if (a.Start.Row <= row2 && a.End.Row >= row1 && a.Start.Column <= col2 && a.End.Column >= col1)
                {
                    sheet.Cells[address].Merge = false;
                }
            }
        }
    }
}
