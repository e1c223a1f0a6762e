// Stand-in for Aspose.Cells.Cells, Cell, Style and Font, as ReportSheetOf_04 uses them: column
// width, one cell's value and style (font name and size, wrapping), row height. 0-based indexes.
using OfficeOpenXml;

namespace Aspose.Cells
{
    public class Cells
    {
        private readonly ExcelWorksheet _sheet;

        internal Cells(ExcelWorksheet sheet)
        {
            _sheet = sheet;
        }

        public Cell this[int row, int column]
        {
            get { return new Cell(_sheet.Cells[row + 1, column + 1]); }
        }

        // Width in characters, as Excel counts it.
        public void SetColumnWidth(int column, double width)
        {
            _sheet.Column(column + 1).Width = width;
        }

        // Height in points.
        public double GetRowHeight(int row)
        {
            return _sheet.Row(row + 1).Height;
        }
    }

    public class Cell
    {
        private readonly ExcelRange _cell;

        internal Cell(ExcelRange cell)
        {
            _cell = cell;
        }

        public object Value
        {
            get { return _cell.Value; }
            set { _cell.Value = value; }
        }

        public Style GetStyle()
        {
            return new Style
            {
                IsTextWrapped = _cell.Style.WrapText,
                Font = new Font { Name = _cell.Style.Font.Name, Size = _cell.Style.Font.Size }
            };
        }

        public void SetStyle(Style style)
        {
            _cell.Style.WrapText = style.IsTextWrapped;
            _cell.Style.Font.Name = style.Font.Name;
            _cell.Style.Font.Size = (float)style.Font.Size;
        }
    }

    public class Style
    {
        public Font Font { get; set; }
        public bool IsTextWrapped { get; set; }
    }

    public class Font
    {
        public string Name { get; set; }
        public double Size { get; set; }
    }
}
