// Stand-in for the drawing object of the ExcelCreator 6 spreadsheet library (AdvanceSoftware)
// that XlsCell.Drawing returns; the callers never name its type. It stands in the ExcelCreator
// namespace, which Belnedex.ExBook.EC and VALVIRIO.SystemDrawing import. Pictures are placed with EPPlus.
using System;
using System.Drawing;
using System.IO;
using OfficeOpenXml;
using OfficeOpenXml.Drawing;

namespace ExcelCreator
{
    public class XlsDrawing
    {
        private readonly ExcelCreator6.XlsCell _cell;

        internal XlsDrawing(ExcelCreator6.XlsCell cell)
        {
            _cell = cell;
        }

        /// <summary>
        /// Places the picture of the file x, y pixels right of and below the range's top-left
        /// corner, width × height pixels large (96 dpi). The callers pass 0 for x2 and y2.
        /// </summary>
        public void AddImage(string fileName, double x, double y, double x2, double y2, double width, double height)
        {
            ExcelWorksheet sheet = _cell.Sheet;
            // The picture is read whole, so the caller may delete the file at once.
            Image image = Image.FromStream(new MemoryStream(File.ReadAllBytes(fileName)));
            ExcelPicture picture = sheet.Drawings.AddPicture("Picture" + Guid.NewGuid().ToString("N"), image);

            // The offsets are carried over into the following columns and rows, so the anchor
            // cell holds the picture's corner.
            double mdw = MaxDigitWidth(sheet);
            int col = _cell.Col1;
            while (x < 0 && col > 1)
            {
                col--;
                x += ColumnPixels(sheet, col, mdw);
            }
            while (x >= ColumnPixels(sheet, col, mdw) && col < ExcelPackage.MaxColumns)
            {
                x -= ColumnPixels(sheet, col, mdw);
                col++;
            }
            int row = _cell.Row1;
            while (y < 0 && row > 1)
            {
                row--;
                y += sheet.Row(row).Height / 0.75;
            }
            while (y >= sheet.Row(row).Height / 0.75 && row < ExcelPackage.MaxRows)
            {
                y -= sheet.Row(row).Height / 0.75;
                row++;
            }
            picture.SetPosition(row - 1, (int)Math.Max(0, y), col - 1, (int)Math.Max(0, x));
            picture.SetSize((int)Math.Round(width), (int)Math.Round(height));
        }

        // Width in pixels of a column, by the spreadsheet rule for widths in characters.
        private static double ColumnPixels(ExcelWorksheet sheet, int col, double mdw)
        {
            double w = sheet.Column(col).Width;
            return Math.Truncate(((256 * w + Math.Truncate(128 / mdw)) / 256) * mdw);
        }

        // Width in pixels of the widest digit of the standard font at DefFontPoint.
        private double MaxDigitWidth(ExcelWorksheet sheet)
        {
            string fontName = sheet.Workbook.Styles.Fonts.Count > 0 ? sheet.Workbook.Styles.Fonts[0].Name : "Calibri";
            using (Bitmap bmp = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font font = new Font(fontName, (float)_cell.Creator.DefFontPoint, GraphicsUnit.Point))
            {
                g.PageUnit = GraphicsUnit.Pixel;
                double max = 0;
                for (char c = '0'; c <= '9'; c++)
                {
                    max = Math.Max(max, g.MeasureString(new string(c, 10), font, PointF.Empty, StringFormat.GenericTypographic).Width / 10);
                }
                return Math.Max(1, Math.Round(max));
            }
        }
    }
}
