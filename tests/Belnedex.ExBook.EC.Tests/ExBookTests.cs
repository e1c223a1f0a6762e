/*
 * Exercises the Excel report layer end to end. Each test writes a one-sheet template named S with
 * EPPlus into a temporary folder, opens it through ExBook or ReportBook, and drives the ExSheet
 * API. It then checks the result through ExSheet getters, or by saving to .xlsx and reading the
 * file back with EPPlus. Template cells holding a hash followed by digits act as keys, which the
 * sheet finds and clears when it reads them. ExSheet rows and columns are zero-based, so (0,0) is
 * A1, while the EPPlus addresses in the assertions are one-based.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using Belnedex.ExBook.EC;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using Xunit;

namespace Belnedex.ExBook.EC.Tests
{
    public class ExBookTests
    {
        // Writes a one-sheet template "S" into a new folder and returns its path.
        private static string MakeTemplate(Action<ExcelWorksheet> fill)
        {
            // A fresh folder per template keeps parallel tests apart, and ReportBook later saves
            // its output next to the template in the same folder.
            string dir = Path.Combine(Path.GetTempPath(), "exbook" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, "template.xlsx");
            using (var p = new ExcelPackage())
            {
                fill(p.Workbook.Worksheets.Add("S"));
                p.SaveAs(new FileInfo(path));
            }
            return path;
        }

        private static ExBook OpenBook(Action<ExcelWorksheet> fill)
        {
            var book = new ExBook();
            book.Open(MakeTemplate(fill));
            return book;
        }

        // Saves the book as .xlsx and reads it back.
        private static ExcelPackage SaveAndRead(ExBook book)
        {
            // The caller owns the returned package and disposes it in a using block; the saved
            // file itself is left in the temp folder.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xlsx");
            book.SaveAs(path);
            return new ExcelPackage(new FileInfo(path));
        }

        /// <summary>
        /// Fills key 1 and key 2 on the first page, then adds a page and fills key 1 again; the
        /// sheet name S must match the sheet MakeTemplate creates.
        /// </summary>
        private class FillSheet : ReportSheetBase
        {
            public FillSheet() : base(new PageNumber()) { _sheetName = "S"; }

            public override bool UpdateSheet(ExSheet sheet)
            {
                sheet.SetValue(1, "a");
                sheet.SetValue(2, 2.5m);
                // After AddPage, the same key number addresses the key's cell on the new page, not
                // the first one.
                sheet.AddPage();
                sheet.SetValue(1, "b");
                return true;
            }
        }

        [Fact]
        public void ReportBook_FillsKeysCopiesPageAndSavesXlsx()
        {
            // Keys sit at A1 (row 0) and B3 (row 2), so the used area is three rows high and the
            // copied page starts at zero-based row 3: A1 maps to A4, C2 to C5 and B3 to B6.
            string template = MakeTemplate(ws => { ws.Cells["A1"].Value = "#1"; ws.Cells["B3"].Value = "#2"; ws.Cells["C2"].Value = "fixed"; });
            var report = new ReportBook(template, "out");
            var sheet = new FillSheet();
            report.Add(sheet);
            report.Open();
            sheet.UpdateSheet(report.ExBook.Sheets["S"]);
            // SaveAs takes a folder; the file name is the "out" passed to the constructor plus
            // .xlsx, as the read-back below shows.
            report.SaveAs(Path.GetDirectoryName(template));
            report.Close();

            using (var p = new ExcelPackage(new FileInfo(Path.Combine(Path.GetDirectoryName(template), "out.xlsx"))))
            {
                var ws = p.Workbook.Worksheets["S"];
                Assert.Equal("a", ws.Cells["A1"].Value);
                // The decimal 2.5m comes back from EPPlus as the double 2.5.
                Assert.Equal(2.5, ws.Cells["B3"].Value);
                // The page copy starts at row 4: fixed text kept, keyed cells cleared, then filled.
                Assert.Equal("fixed", ws.Cells["C5"].Value);
                Assert.Equal("b", ws.Cells["A4"].Value);
                // B6 is the second page's copy of key 2; it was cleared with the key and never
                // set, so it reads null.
                Assert.Null(ws.Cells["B6"].Value);
            }
        }

        [Fact]
        public void CellKeys_FirstDigitTagWinsAndUnknownKeysAreLogged()
        {
            var book = OpenBook(ws =>
            {
                // Only C1 (row 0, col 2), A2 (row 1, col 0) and B2 (row 1, col 1) hold a hash with
                // digits; C1 and A2 both say 7, and C1 comes first in row order.
                ws.Cells["A1"].Value = "#"; ws.Cells["B1"].Value = "#x1"; ws.Cells["C1"].Value = "#7";
                ws.Cells["A2"].Value = "#7"; ws.Cells["B2"].Value = "#12";
            });
            ExSheet s = book.Sheets["S"];
            // Key 7 resolves to C1 (row 0, col 2), not A2, so the first cell found keeps a
            // duplicated key.
            Assert.Equal(0, s.GetRow(7));
            Assert.Equal(2, s.GetCol(7));
            Assert.Equal(1, s.GetRow(12));
            // Tags are cleared when the sheet is read; plain text that is not a tag stays.
            Assert.Equal("", s.Cell(12).Value);
            Assert.Equal("#x1", s.GetValueByAddress(0, 1));
            // An unknown key reads as null, and writing one is recorded in book.Errors instead of
            // throwing, which gives exactly one entry here.
            Assert.Null(s.GetValue(99));
            s.SetValue(99, "z");
            Assert.Single(book.Errors);
            book.Close();
        }

        [Fact]
        public void Cell_OutsideTheUsedAreaReadsEmpty()
        {
            // Content at A1 and B2 makes the used area 2 by 2, so PageRows and PageCols are both
            // 2.
            var book = OpenBook(ws => { ws.Cells["A1"].Value = "ID"; ws.Cells["B2"].Value = 3; });
            ExSheet s = book.Sheets["S"];
            Assert.Equal(2, s.PageRows);
            Assert.Equal(2, s.PageCols);
            // Cell(2,2) lies one past the used area in both directions and still returns a cell,
            // whose value reads as empty.
            Assert.Equal("", s.Cell(s.PageRows, s.PageCols).Value.ToString());
            Assert.Equal(3.0, Convert.ToDouble(s.Cell(1, 1).Value));
            book.Close();
        }

        [Fact]
        public void AddPage_MovesTheOffsetByPageRowsAndCopiesRowHeights()
        {
            // The page is two rows (A1 and B2), with key 5 at row 1, col 1, and the second row is
            // 30 high.
            var book = OpenBook(ws => { ws.Cells["A1"].Value = "t"; ws.Cells["B2"].Value = "#5"; ws.Row(2).Height = 30; });
            ExSheet s = book.Sheets["S"];
            s.AddPage();
            s.AddPage();
            // Two added pages of two rows each move the offset from 0 to 4, giving three pages in
            // all.
            Assert.Equal(4, s.ActivePageOffsetRow);
            Assert.Equal(3, s.PageCount);
            // Key row 1 plus offset 4 gives row 5, so SetValue(5) writes B6 and the fixed "t" is
            // copied to A5.
            Assert.Equal(5, s.GetRowOfActivePage(5));
            s.SetValue(5, "p3");
            Assert.Equal("p3", s.GetValueByAddress(5, 1));
            Assert.Equal("t", s.GetValueByAddress(4, 0));
            Assert.Equal(30, s.Cell(5, 0).RowHeight);
            book.Close();
        }

        [Fact]
        public void InsertDeleteAndCopyRow_ShiftRowsAndCarryHeights()
        {
            var book = OpenBook(ws =>
            {
                ws.Cells["A1"].Value = "r0"; ws.Cells["A2"].Value = "r1"; ws.Cells["A3"].Value = "r2";
                ws.Row(1).Height = 25;
            });
            ExSheet s = book.Sheets["S"];
            // InsertRow(1,1) puts one blank row at zero-based row 1, moving r1 and r2 down by one.
            s.InsertRow(1, 1);
            Assert.Equal("", s.GetValueByAddress(1, 0));
            Assert.Equal("r1", s.GetValueByAddress(2, 0));
            // The inserted row takes the 25 height of row 0 above it.
            Assert.Equal(25, s.Cell(1, 0).RowHeight);
            // The row pushed down keeps its own height.
            Assert.Equal(15, s.Cell(2, 0).RowHeight);
            s.DeleteRow(1, 1);
            Assert.Equal("r1", s.GetValueByAddress(1, 0));
            // The source above the target: rows are inserted at the target and the source pasted there.
            s.CopyRow(0, 1, 2, true);
            Assert.Equal("r0", s.GetValueByAddress(2, 0));
            Assert.Equal("r2", s.GetValueByAddress(3, 0));
            Assert.Equal(25, s.Cell(2, 0).RowHeight);
            // The source below the target: the insertion moves it down one row, and that row is pasted, with its height.
            s.CopyRow(2, 1, 1, true);
            Assert.Equal(new[] { "r0", "r0", "r1", "r0", "r2" }, new[] { 0, 1, 2, 3, 4 }.Select(r => (string)s.GetValueByAddress(r, 0)).ToArray());
            Assert.Equal(25, s.Cell(1, 0).RowHeight);
            // Two columns inserted at 0 move column A to C (index 2); deleting one at 0 moves it
            // back to index 1.
            s.InsertColumn(0, 2);
            Assert.Equal("r0", s.GetValueByAddress(0, 2));
            s.DeleteColumn(0, 1);
            Assert.Equal("r0", s.GetValueByAddress(0, 1));
            book.Close();
            // Several rows at once: every column's cells below move up by all of them.
            book = OpenBook(ws => { ws.Cells["B19"].Value = "x"; ws.Cells["B32"].Value = "b"; ws.Cells["C32"].Value = "c"; });
            s = book.Sheets["S"];
            // This joins B33:C33 (zero-based row 32), as the merged range checked after the delete
            // and copy shows.
            s.JointCell(1, 32, 2, 32);
            // Deleting seven rows from 12 removes rows 12 to 18, B19 included, so row 31 moves up
            // to 24 and the joined row 32 to 25.
            s.DeleteRow(12, 7);
            Assert.Equal("b", s.GetValueByAddress(24, 1));
            Assert.Equal("c", s.GetValueByAddress(24, 2));
            // A row whose joined cells the deletion moved up is copied with them.
            s.CopyRow(25, 1, 26, true);
            using (var p = SaveAndRead(book))
            {
                Assert.Contains("B27:C27", p.Workbook.Worksheets["S"].MergedCells);
            }
        }

        [Fact]
        public void SheetsCopyAndRemove_KeepCollectionAndWorkbookInStep()
        {
            // The template already merges A1:B1, and JointCell then joins A1:B2 over it.
            var book = OpenBook(ws => { ws.Cells["A1"].Value = "#1"; ws.Cells["B2"].Value = "x"; ws.Cells["A1:B1"].Merge = true; });
            // Merging over a merged range first: the sheet must still copy.
            book.Sheets["S"].JointCell(0, 0, 1, 1);
            ExSheet copy = book.Sheets.Copy(book.Sheets["S"], "S2");
            // The copy is placed after its source in the workbook, so S stays at index 0 and S2 is
            // at 1.
            Assert.Equal(new[] { "S", "S2" }, new[] { book.XlBook.SheetName2(0), book.XlBook.SheetName2(1) });
            copy.SetValue(1, "in copy");
            Assert.Equal("in copy", copy.GetValueByAddress(0, 0));
            // The copy's cells are separate: writing key 1 in S2 leaves the original's cleared A1
            // empty.
            Assert.Equal("", book.Sheets["S"].GetValueByAddress(0, 0));
            // RemoveAt must drop the sheet from both ExBook.Sheets and the workbook, so the copy
            // becomes index 0 in each.
            book.Sheets.RemoveAt(0);
            Assert.Equal(1, book.XlBook.SheetCount);
            Assert.Equal("S2", book.Sheets[0].Text);
            using (var p = SaveAndRead(book))
            {
                // The copy keeps the joined range.
                Assert.Equal(new[] { "A1:B2" }, p.Workbook.Worksheets["S2"].MergedCells);
            }
            book.Close();
        }

        [Fact]
        public void SetLineStyle_AllDrawsFourSidesAndTopStopsOutsideTheArea()
        {
            var book = OpenBook(ws => { ws.Cells["A1"].Value = "a"; ws.Cells["B2"].Value = "b"; });
            ExSheet s = book.Sheets["S"];
            s.SetLineStyle(0, 0, ExSheet.Borders.All, ExSheet.BorderStyles.Thin, Color.Black);
            // Row 5 is past the two-row used area, so this Top border is expected to draw nothing
            // at A6.
            s.SetLineStyle(5, 0, ExSheet.Borders.Top, ExSheet.BorderStyles.Thin, Color.Black);
            using (var p = SaveAndRead(book))
            {
                var b = p.Workbook.Worksheets["S"].Cells["A1"].Style.Border;
                Assert.Equal(new[] { ExcelBorderStyle.Thin, ExcelBorderStyle.Thin, ExcelBorderStyle.Thin, ExcelBorderStyle.Thin },
                    new[] { b.Top.Style, b.Bottom.Style, b.Left.Style, b.Right.Style });
                Assert.Equal(ExcelBorderStyle.None, p.Workbook.Worksheets["S"].Cells["A6"].Style.Border.Top.Style);
            }
        }
    
        [Fact]
        public void SetImage_PlacesThePictureAtTheKeyCellOfTheActivePage()
        {
            // Key 4 sits at C3 (row 2, col 2), so the page is three rows high.
            var book = OpenBook(ws => { ws.Cells["C3"].Value = "#4"; });
            ExSheet s = book.Sheets["S"];
            // After one AddPage the offset is 3, so key 4 on the active page is row 5, col 2 (C6).
            s.AddPage();
            using (var img = new Bitmap(40, 20))
            {
                s.SetImage(4, img);
            }
            using (var p = SaveAndRead(book))
            {
                var pic = p.Workbook.Worksheets["S"].Drawings[0];
                // EPPlus anchors From.Row and From.Column are zero-based, so {5,2} means the
                // picture starts at C6.
                Assert.Equal(new[] { 5, 2 }, new[] { pic.From.Row, pic.From.Column });
            }
        }
    }
}
