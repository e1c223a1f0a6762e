// Part of the Aspose.Cells stand-in: the renderer behind Workbook.Save(pdf, PdfSaveOptions).
// A plain one: each visible sheet's print area (or A1 to the last used cell and pictures) is laid out with its
// column widths and row heights, cut into pages of the sheet's paper size, orientation and margins
// (scaled down for fit-to-page; manual row and column breaks kept unless fitting; pages run down,
// then across), and each page gets the cells' fills, borders, values (merged areas as one cell)
// and the sheet's pictures. PDFsharp writes the PDF with the fonts of FontResolver.
using System;
using System.Collections.Generic;
using System.IO;
using OfficeOpenXml;
using OfficeOpenXml.Drawing;
using OfficeOpenXml.Style;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace Aspose.Cells
{
    internal static class CellsPdfRenderer
    {
        private const double EmuPerPoint = 12700;

        internal static void Render(ExcelWorkbook book, string pdfFileName)
        {
            FontResolver.Install();
            using (PdfDocument pdf = new PdfDocument())
            {
                foreach (ExcelWorksheet sheet in book.Worksheets)
                {
                    if (sheet.Hidden == eWorkSheetHidden.Visible) RenderSheet(sheet, pdf);
                }
                pdf.Save(pdfFileName);
            }
        }

        // Excel's column width (characters of the default font, 7 px per character) in points.
        internal static double ColumnWidthPoints(ExcelWorksheet sheet, int col)
        {
            ExcelColumn column = sheet.Column(col);
            if (column.Hidden) return 0;
            return Math.Truncate((256 * column.Width + Math.Truncate(128.0 / 7)) / 256 * 7) * 0.75;
        }

        private static double RowHeightPoints(ExcelWorksheet sheet, int row)
        {
            ExcelRow r = sheet.Row(row);
            return r.Hidden ? 0 : r.Height;
        }

        private static XFont CellFont(ExcelRange cell, double scale = 1)
        {
            ExcelFont f = cell.Style.Font;
            XFontStyleEx style = (f.Bold ? XFontStyleEx.Bold : 0) | (f.Italic ? XFontStyleEx.Italic : 0);
            return new XFont(string.IsNullOrEmpty(f.Name) ? "Arial" : f.Name, (f.Size > 0 ? f.Size : 11) * scale, style);
        }

        // Height in points of the cell's text, wrapped to the width, rounded up to whole pixels at
        // CellsHelper.DPI.
        internal static double TextHeight(ExcelRange cell, double width)
        {
            FontResolver.Install();
            XFont font = CellFont(cell);
            int lines = WrapLines(cell.Text, font, width).Count;
            double pixels = Math.Ceiling(lines * font.GetHeight() * CellsHelper.DPI / 72.0);
            return pixels * 72.0 / CellsHelper.DPI;
        }

        private static List<string> WrapLines(string text, XFont font, double width)
        {
            List<string> lines = new List<string>();
            XGraphics measure = XGraphics.CreateMeasureContext(new XSize(1000, 1000), XGraphicsUnit.Point, XPageDirection.Downwards);
            foreach (string paragraph in (text ?? "").Replace("\r\n", "\n").Split('\n'))
            {
                string line = "";
                foreach (char c in paragraph)
                {
                    string next = line + c;
                    if (line.Length > 0 && measure.MeasureString(next, font).Width > width)
                    {
                        // Break after the last space of the line where there is one.
                        int space = c == ' ' ? line.Length : line.LastIndexOf(' ');
                        if (space > 0)
                        {
                            lines.Add(line.Substring(0, space));
                            next = (line.Substring(space) + c).TrimStart(' ');
                        }
                        else
                        {
                            lines.Add(line);
                            next = c.ToString();
                        }
                    }
                    line = next;
                }
                lines.Add(line);
            }
            return lines;
        }

        private static void RenderSheet(ExcelWorksheet sheet, PdfDocument pdf)
        {
            ExcelAddressBase area = sheet.PrinterSettings.PrintArea ?? sheet.Dimension;
            if (area == null) return;
            int r1 = area.Start.Row, r2 = area.End.Row, c1 = area.Start.Column, c2 = area.End.Column;
            if (sheet.PrinterSettings.PrintArea == null)
            {
                // Without a print area the sheet prints from A1, as Excel prints it (the empty rows above its first
                // used cell keep their place on the page), and the pictures are printed too, wherever they lie.
                r1 = 1;
                c1 = 1;
                foreach (ExcelDrawing drawing in sheet.Drawings)
                {
                    r2 = Math.Max(r2, drawing.To.Row + 1);
                    c2 = Math.Max(c2, drawing.To.Column + 1);
                }
            }

            ExcelPrinterSettings ps = sheet.PrinterSettings;
            XSize paper = PaperSize(Setting(() => ps.PaperSize, ePaperSize.A4));
            if (Setting(() => ps.Orientation, eOrientation.Portrait) == eOrientation.Landscape) paper = new XSize(paper.Height, paper.Width);
            double left = (double)ps.LeftMargin * 72, right = (double)ps.RightMargin * 72;
            double top = (double)ps.TopMargin * 72, bottom = (double)ps.BottomMargin * 72;
            if (sheet.WorksheetXml.GetElementsByTagName("pageMargins").Count == 0)
            {
                // A sheet that sets no margins has Excel's default ones (0.7 inch at the sides, 0.75 at the top and bottom).
                left = right = 0.7 * 72;
                top = bottom = 0.75 * 72;
            }
            double printWidth = paper.Width - left - right, printHeight = paper.Height - top - bottom;

            double[] x = new double[c2 - c1 + 2];
            for (int c = c1; c <= c2; c++) x[c - c1 + 1] = x[c - c1] + ColumnWidthPoints(sheet, c);
            double[] y = new double[r2 - r1 + 2];
            for (int r = r1; r <= r2; r++) y[r - r1 + 1] = y[r - r1] + RowHeightPoints(sheet, r);

            int percent = Setting(() => ps.Scale, 100);
            double scale = percent > 0 ? percent / 100.0 : 1;
            bool fit = Setting(() => ps.FitToPage, false);
            int tall = 0;
            if (fit)
            {
                int wide = Setting(() => ps.FitToWidth, 1);
                tall = Setting(() => ps.FitToHeight, 1);
                scale = 1;
                if (wide > 0) scale = Math.Min(scale, wide * printWidth / x[x.Length - 1]);
                if (tall > 0) scale = Math.Min(scale, tall * printHeight / y[y.Length - 1]);
            }

            // Fitting to pages ignores the manual breaks, as Excel does. A sheet fitted to N pages
            // tall prints on N pages of about equal height, as the reports count on, also where its
            // width sets the scale (Excel would leave fewer pages then); each page still fits.
            List<int[]> rowPages = tall > 1 ? SplitEvenly(r1, r2, y, tall) : Split(r1, r2, y, printHeight / scale, r => !fit && sheet.Row(r).PageBreak);
            if (tall > 1)
            {
                foreach (int[] rows in rowPages) scale = Math.Min(scale, printHeight / (y[rows[1] - r1 + 1] - y[rows[0] - r1]));
            }
            List<int[]> colPages = Split(c1, c2, x, printWidth / scale, c => !fit && sheet.Column(c).PageBreak);
            foreach (int[] cols in colPages)
            {
                foreach (int[] rows in rowPages)
                {
                    PdfPage page = pdf.AddPage();
                    page.Width = XUnit.FromPoint(paper.Width);
                    page.Height = XUnit.FromPoint(paper.Height);
                    using (XGraphics g = XGraphics.FromPdfPage(page))
                    {
                        g.TranslateTransform(left, top);
                        g.ScaleTransform(scale);
                        g.TranslateTransform(-x[cols[0] - c1], -y[rows[0] - r1]);
                        g.IntersectClip(new XRect(x[cols[0] - c1], y[rows[0] - r1], x[cols[1] - c1 + 1] - x[cols[0] - c1], y[rows[1] - r1 + 1] - y[rows[0] - r1]));
                        DrawCells(sheet, g, rows, cols, r1, c1, x, y);
                        DrawPictures(sheet, g, r1, c1, r2, c2, x, y);
                    }
                }
            }
        }

        // A page setting of the sheet; EPPlus throws for some that the book does not hold.
        private static T Setting<T>(Func<T> read, T otherwise)
        {
            try
            {
                return read();
            }
            catch (Exception)
            {
                return otherwise;
            }
        }

        // Cuts the rows (or columns) first..last into pages no longer than the page length, and
        // after each one with a manual break.
        private static List<int[]> Split(int first, int last, double[] pos, double length, Func<int, bool> breakAfter)
        {
            List<int[]> pages = new List<int[]>();
            int start = first;
            for (int i = first; i <= last; i++)
            {
                // A hair over the length is the rounding of a fitted scale.
                bool full = i > start && pos[i - first + 1] - pos[start - first] > length * (1 + 1e-9);
                if (full)
                {
                    pages.Add(new[] { start, i - 1 });
                    start = i;
                }
                if (i < last && breakAfter(i))
                {
                    pages.Add(new[] { start, i });
                    start = i + 1;
                }
            }
            if (start <= last) pages.Add(new[] { start, last });
            return pages;
        }

        // Cuts the rows first..last into as many pages as count (one row at least each): page k
        // ends at the row whose bottom lies nearest to k / count of the whole height.
        private static List<int[]> SplitEvenly(int first, int last, double[] pos, int count)
        {
            List<int[]> pages = new List<int[]>();
            int start = first;
            for (int k = 1; k < count && start < last; k++)
            {
                double target = pos[last - first + 1] * k / count;
                int end = start;
                while (end < last - (count - k) && Math.Abs(pos[end - first + 2] - target) <= Math.Abs(pos[end - first + 1] - target)) end++;
                pages.Add(new[] { start, end });
                start = end + 1;
            }
            pages.Add(new[] { start, last });
            return pages;
        }

        private static void DrawCells(ExcelWorksheet sheet, XGraphics g, int[] rows, int[] cols, int r1, int c1, double[] x, double[] y)
        {
            int r2 = r1 + y.Length - 2, c2 = c1 + x.Length - 2;
            for (int r = rows[0]; r <= rows[1]; r++)
            {
                for (int c = cols[0]; c <= cols[1]; c++)
                {
                    string merged = sheet.MergedCells[r, c];
                    if (merged == null)
                    {
                        // A text runs on over the empty cells on the side(s) its alignment sends it to, as
                        // Excel shows it, and is cut at the first cell that holds something.
                        ExcelRange cell = sheet.Cells[r, c];
                        ExcelHorizontalAlignment h = cell.Style.HorizontalAlignment;
                        int from = c, to = c;
                        if (cell.Value is string && !cell.Style.WrapText && !cell.Style.ShrinkToFit)
                        {
                            if (h != ExcelHorizontalAlignment.Right) while (to < c2 && IsEmpty(sheet, r, to + 1)) to++;
                            if (h == ExcelHorizontalAlignment.Right || h == ExcelHorizontalAlignment.Center) while (from > c1 && IsEmpty(sheet, r, from - 1)) from--;
                        }
                        DrawCell(g, cell, new XRect(x[c - c1], y[r - r1], x[c - c1 + 1] - x[c - c1], y[r - r1 + 1] - y[r - r1]), x[from - c1], x[to - c1 + 1]);
                        continue;
                    }
                    // A merged area is drawn whole (the page clips it) from its first cell on this page.
                    ExcelAddressBase m = new ExcelAddressBase(merged);
                    if (r != Math.Max(m.Start.Row, rows[0]) || c != Math.Max(m.Start.Column, cols[0])) continue;
                    int left = Math.Max(m.Start.Column, c1) - c1, right = Math.Min(m.End.Column, c2) - c1 + 1;
                    int top = Math.Max(m.Start.Row, r1) - r1, bottom = Math.Min(m.End.Row, r2) - r1 + 1;
                    DrawCell(g, sheet.Cells[m.Start.Row, m.Start.Column], new XRect(x[left], y[top], x[right] - x[left], y[bottom] - y[top]), x[left], x[right], sheet.Cells[m.End.Row, m.End.Column]);
                }
            }
        }

        private static bool IsEmpty(ExcelWorksheet sheet, int row, int col)
        {
            object value = sheet.Cells[row, col].Value;
            return (value == null || value as string == "") && sheet.MergedCells[row, col] == null;
        }

        // The text is cut at textLeft and textRight: its cell's (or merged area's) edges, or those of the empty cells it runs on over.
        // A merged area's bottom and right borders are those of its last cell.
        private static void DrawCell(XGraphics g, ExcelRange cell, XRect rect, double textLeft, double textRight, ExcelRange last = null)
        {
            if (rect.Width <= 0 || rect.Height <= 0) return;
            ExcelStyle style = cell.Style;
            if (style.Fill.PatternType == ExcelFillStyle.Solid)
            {
                XColor fill = ToColor(style.Fill.BackgroundColor.Rgb, XColors.White);
                g.DrawRectangle(new XSolidBrush(fill), rect);
            }

            string text = cell.Text;
            if (!string.IsNullOrEmpty(text))
            {
                XFont font = CellFont(cell);
                XBrush brush = new XSolidBrush(ToColor(style.Font.Color.Rgb, XColors.Black));
                List<string> lines = style.WrapText ? WrapLines(text, font, rect.Width - 4) : new List<string>(text.Replace("\r\n", "\n").Split('\n'));
                if (style.ShrinkToFit && !style.WrapText)
                {
                    // Shrunk to fit: a font small enough for the widest line to fit the cell.
                    double widest = 0;
                    foreach (string line in lines) widest = Math.Max(widest, g.MeasureString(line, font).Width);
                    if (widest > rect.Width - 4) font = CellFont(cell, (rect.Width - 4) / widest);
                }
                double lineHeight = font.GetHeight();
                double textHeight = lines.Count * lineHeight;
                double top = style.VerticalAlignment == ExcelVerticalAlignment.Top ? rect.Top + 1
                    : style.VerticalAlignment == ExcelVerticalAlignment.Center ? rect.Top + (rect.Height - textHeight) / 2
                    : rect.Bottom - textHeight - 1;
                bool number = cell.Value is double || cell.Value is int || cell.Value is decimal || cell.Value is float || cell.Value is long;
                bool center = style.HorizontalAlignment == ExcelHorizontalAlignment.Center || style.HorizontalAlignment == ExcelHorizontalAlignment.CenterContinuous;
                bool right = style.HorizontalAlignment == ExcelHorizontalAlignment.Right || (style.HorizontalAlignment == ExcelHorizontalAlignment.General && number);
                XStringFormat format = center ? XStringFormats.TopCenter : right ? XStringFormats.TopRight : XStringFormats.TopLeft;
                double anchor = center ? rect.Left + rect.Width / 2 : right ? rect.Right - 2 : rect.Left + 2;
                XGraphicsState state = g.Save();
                g.IntersectClip(new XRect(textLeft, top, textRight - textLeft, textHeight));
                foreach (string line in lines)
                {
                    g.DrawString(line, font, brush, new XPoint(anchor, top), format);
                    top += lineHeight;
                }
                g.Restore(state);
            }

            ExcelStyle end = (last ?? cell).Style;
            DrawBorder(g, style.Border.Top, rect.TopLeft, rect.TopRight);
            DrawBorder(g, end.Border.Bottom, rect.BottomLeft, rect.BottomRight);
            DrawBorder(g, style.Border.Left, rect.TopLeft, rect.BottomLeft);
            DrawBorder(g, end.Border.Right, rect.TopRight, rect.BottomRight);
        }

        private static void DrawBorder(XGraphics g, ExcelBorderItem border, XPoint from, XPoint to)
        {
            if (border.Style == ExcelBorderStyle.None) return;
            double width = border.Style == ExcelBorderStyle.Thick ? 1.5 : border.Style == ExcelBorderStyle.Medium || border.Style == ExcelBorderStyle.Double ? 1 : 0.5;
            XPen pen = new XPen(ToColor(border.Color.Rgb, XColors.Black), width);
            if (border.Style == ExcelBorderStyle.Dotted || border.Style == ExcelBorderStyle.Hair) pen.DashStyle = XDashStyle.Dot;
            else if (border.Style.ToString().Contains("Dash")) pen.DashStyle = XDashStyle.Dash;
            g.DrawLine(pen, from, to);
        }

        private static XColor ToColor(string argb, XColor otherwise)
        {
            if (string.IsNullOrEmpty(argb) || argb.Length < 6) return otherwise;
            uint value = Convert.ToUInt32(argb, 16);
            if (argb.Length == 6) value |= 0xFF000000;
            return XColor.FromArgb((int)value);
        }

        private static void DrawPictures(ExcelWorksheet sheet, XGraphics g, int r1, int c1, int r2, int c2, double[] x, double[] y)
        {
            foreach (ExcelDrawing drawing in sheet.Drawings)
            {
                ExcelPicture picture = drawing as ExcelPicture;
                if (picture == null || picture.Image == null) continue;
                int fromCol = picture.From.Column + 1, fromRow = picture.From.Row + 1, toCol = picture.To.Column + 1, toRow = picture.To.Row + 1;
                if (fromCol < c1 || fromRow < r1 || fromCol > c2 || fromRow > r2) continue;
                double left = x[fromCol - c1] + picture.From.ColumnOff / EmuPerPoint;
                double top = y[fromRow - r1] + picture.From.RowOff / EmuPerPoint;
                double right = x[Math.Min(toCol, c2 + 1) - c1] + (toCol <= c2 ? picture.To.ColumnOff / EmuPerPoint : 0);
                double bottom = y[Math.Min(toRow, r2 + 1) - r1] + (toRow <= r2 ? picture.To.RowOff / EmuPerPoint : 0);
                using (MemoryStream stream = new MemoryStream())
                {
                    picture.Image.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                    stream.Position = 0;
                    using (XImage image = XImage.FromStream(stream))
                    {
                        g.DrawImage(image, new XRect(left, top, Math.Max(right - left, 1), Math.Max(bottom - top, 1)));
                    }
                }
            }
        }

        // Paper size in points for the sizes the reports use (A4 otherwise).
        private static XSize PaperSize(ePaperSize size)
        {
            switch (size)
            {
                case ePaperSize.A3: return new XSize(841.89, 1190.55);
                case ePaperSize.A5: return new XSize(419.53, 595.28);
                case ePaperSize.B4: return new XSize(728.5, 1031.81);
                case ePaperSize.B5: return new XSize(515.91, 728.5);
                case ePaperSize.Letter: return new XSize(612, 792);
                case ePaperSize.Legal: return new XSize(612, 1008);
                default: return new XSize(595.28, 841.89);
            }
        }
    }
}
