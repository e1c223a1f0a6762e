// Stand-in for ExcelCreator6.XlsCellAttr of the ExcelCreator 6 spreadsheet library
// (AdvanceSoftware): the format of a cell or range (merge, borders on the range's edges, font,
// fill, alignment, shrink to fit), written through EPPlus styles.
using System.Drawing;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace ExcelCreator6
{
    public class XlsCellAttr
    {
        // Null for an attribute made apart from any cell; it then changes nothing.
        private readonly XlsCell _cell;

        public XlsCellAttr(XlsxCreator creator)
        {
        }

        internal XlsCellAttr(XlsCell cell)
        {
            _cell = cell;
        }

        private ExcelStyle Style(int row1, int col1, int row2, int col2)
        {
            return _cell.Sheet.Cells[row1, col1, row2, col2].Style;
        }

        private ExcelStyle RangeStyle
        {
            get { return Style(_cell.Row1, _cell.Col1, _cell.Row2, _cell.Col2); }
        }

        /// <summary>Merges the range (or undoes the merges in it).</summary>
        public bool Joint
        {
            set
            {
                if (_cell == null) return;
                XlsCell.Unmerge(_cell.Sheet, _cell.Row1, _cell.Col1, _cell.Row2, _cell.Col2);
                if (value)
                {
                    _cell.Range.Merge = true;
                }
            }
        }

        public void LineTop(xlBorderStyle style, Color color)
        {
            if (_cell == null) return;
            SetBorder(Style(_cell.Row1, _cell.Col1, _cell.Row1, _cell.Col2).Border.Top, style, color);
        }

        public void LineBottom(xlBorderStyle style, Color color)
        {
            if (_cell == null) return;
            SetBorder(Style(_cell.Row2, _cell.Col1, _cell.Row2, _cell.Col2).Border.Bottom, style, color);
        }

        public void LineLeft(xlBorderStyle style, Color color)
        {
            if (_cell == null) return;
            SetBorder(Style(_cell.Row1, _cell.Col1, _cell.Row2, _cell.Col1).Border.Left, style, color);
        }

        public void LineRight(xlBorderStyle style, Color color)
        {
            if (_cell == null) return;
            SetBorder(Style(_cell.Row1, _cell.Col2, _cell.Row2, _cell.Col2).Border.Right, style, color);
        }

        private static void SetBorder(ExcelBorderItem border, xlBorderStyle style, Color color)
        {
            border.Style = ToBorderStyle(style);
            if (border.Style != ExcelBorderStyle.None)
            {
                border.Color.SetColor(color);
            }
        }

        private static ExcelBorderStyle ToBorderStyle(xlBorderStyle style)
        {
            switch (style)
            {
                case xlBorderStyle.xlLineNone: return ExcelBorderStyle.None;
                case xlBorderStyle.xlLineDashDot: return ExcelBorderStyle.DashDot;
                case xlBorderStyle.xlLineDashDotDot: return ExcelBorderStyle.DashDotDot;
                case xlBorderStyle.xlLineDashed: return ExcelBorderStyle.Dashed;
                case xlBorderStyle.xlLineDotted: return ExcelBorderStyle.Dotted;
                case xlBorderStyle.xlLineDouble: return ExcelBorderStyle.Double;
                case xlBorderStyle.xlLineHair: return ExcelBorderStyle.Hair;
                case xlBorderStyle.xlLineMedium: return ExcelBorderStyle.Medium;
                case xlBorderStyle.xlLineMediumDashDot: return ExcelBorderStyle.MediumDashDot;
                case xlBorderStyle.xlLineMediumDashDotDot: return ExcelBorderStyle.MediumDashDotDot;
                case xlBorderStyle.xlLineMediumDashed: return ExcelBorderStyle.MediumDashed;
                case xlBorderStyle.xlLineSlantDashDot: return ExcelBorderStyle.MediumDashDot; // EPPlus has no slanted line
                case xlBorderStyle.xlLineThick: return ExcelBorderStyle.Thick;
                default:
                    // xlLineThin, and a style number this stand-in does not name (VALVIRIO.SystemDrawing
                    // ReportSheetOf_28 passes 16777216 for its boxes), draw a thin line.
                    return ExcelBorderStyle.Thin;
            }
        }

        public xlFontStyle FontStyle
        {
            set
            {
                if (_cell == null) return;
                RangeStyle.Font.Bold = (value & xlFontStyle.fsBold) == xlFontStyle.fsBold;
            }
        }

        /// <summary>Shrinks the text to fit the cell.</summary>
        public bool Fit
        {
            set
            {
                if (_cell == null) return;
                RangeStyle.ShrinkToFit = value;
            }
        }

        public xlPosHorz PosHorz
        {
            set
            {
                if (_cell == null) return;
                // The value is ignored in this stub, so every range is aligned right, unlike
                // ExcelCreator, which sets the horizontal alignment it is given.
                RangeStyle.HorizontalAlignment = ExcelHorizontalAlignment.Right;
            }
        }

        public Color BackColor
        {
            set
            {
                if (_cell == null) return;
                ExcelStyle style = RangeStyle;
                style.Fill.PatternType = ExcelFillStyle.Solid;
                style.Fill.BackgroundColor.SetColor(value);
            }
        }

        public Color FontColor
        {
            set
            {
                if (_cell == null) return;
                RangeStyle.Font.Color.SetColor(value);
            }
        }
    }
}
