// Stand-in for ExcelCreator6.XlsxCreator of the ExcelCreator 6 spreadsheet library
// (AdvanceSoftware), written from its callers in Belnedex.ExBook.EC and VALVIRIO.SystemDrawing: one open .xlsx book, a current
// sheet (SheetNo) that Pos/Cell reach, and 0-based column/row indexes. EPPlus reads and writes
// the book.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using OfficeOpenXml;

namespace ExcelCreator6
{
    public class XlsxCreator : IDisposable
    {
        private ExcelPackage _package;
        private int _sheetNo;
        private xlErrorNo _errorNo = xlErrorNo.XL_SUCCESS;
        // Range remembered by XlsCell.Copy for the next XlsCell.Paste.
        private ExcelRange _copied;

        public XlsxCreator()
        {
            DefFontPoint = 11.0;
        }

        /// <summary>Key word given to the engine; kept as given.</summary>
        public string KeyWord { get; set; }

        /// <summary>Scale mode of the book; kept as given.</summary>
        public xlScaleMode ScaleMode { get; set; }

        /// <summary>Point size of the standard font, by which column widths turn into pixels when images are placed.</summary>
        public double DefFontPoint { get; set; }

        /// <summary>Makes Excel recalculate every formula when the saved book is opened.</summary>
        public bool FullCalcOnLoad
        {
            get { return Book.FullCalcOnLoad; }
            set { Book.FullCalcOnLoad = value; }
        }

        public xlErrorNo ErrorNo
        {
            get { return _errorNo; }
        }

        /// <summary>Opens a book. The file is read whole, so it may be deleted while the book is open.</summary>
        public void OpenBook(string fileName)
        {
            _package = new ExcelPackage(new MemoryStream(File.ReadAllBytes(fileName)));
            _sheetNo = 0;
            _copied = null;
            if (Book.Styles.Fonts.Count > 0)
            {
                DefFontPoint = (double)Book.Styles.Fonts[0].Size;
            }
        }

        internal ExcelWorkbook Book
        {
            get
            {
                if (_package == null)
                {
                    throw new InvalidOperationException("No book is open.");
                }
                return _package.Workbook;
            }
        }

        internal ExcelWorksheet Sheet(int sheetNo)
        {
            return Book.Worksheets.ElementAt(sheetNo);
        }

        internal ExcelWorksheet CurrentSheet
        {
            get { return Sheet(_sheetNo); }
        }

        internal ExcelRange Copied
        {
            get { return _copied; }
            set { _copied = value; }
        }

        public int SheetCount
        {
            get { return Book.Worksheets.Count; }
        }

        /// <summary>Name of the sheet at the 0-based index.</summary>
        public string SheetName2(int sheetNo)
        {
            return Sheet(sheetNo).Name;
        }

        /// <summary>0-based index of the named sheet, -1 when there is none.</summary>
        public int SheetNo2(string sheetName)
        {
            int no = 0;
            foreach (ExcelWorksheet ws in Book.Worksheets)
            {
                if (ws.Name == sheetName)
                {
                    return no;
                }
                no++;
            }
            return -1;
        }

        /// <summary>The sheet that Pos, Cell and the page settings work on.</summary>
        public int SheetNo
        {
            get { return _sheetNo; }
            set { _sheetNo = value; }
        }

        /// <summary>The sheet shown selected when the saved book is opened.</summary>
        public int ActiveSheet
        {
            set
            {
                int no = 0;
                foreach (ExcelWorksheet ws in Book.Worksheets)
                {
                    ws.View.TabSelected = (no == value);
                    no++;
                }
                Book.View.ActiveTab = value;
            }
        }

        /// <summary>Copies a sheet under a new name so that the copy stands at index destNo.</summary>
        public void CopySheet(int sourceNo, int destNo, string newName)
        {
            if (Sheet(sourceNo).MergedCells.Any(a => a == null))
            {
                // EPPlus keeps an empty entry for each merge undone in a sheet and fails to copy
                // such a sheet; the book written and read again has none.
                MemoryStream saved = new MemoryStream();
                _package.SaveAs(saved);
                _package.Dispose();
                _package = new ExcelPackage(new MemoryStream(saved.ToArray()));
                _copied = null;
            }
            ExcelWorksheet source = Sheet(sourceNo);
            int count = Book.Worksheets.Count;
            Book.Worksheets.Add(newName, source);
            if (destNo < count)
            {
                Book.Worksheets.MoveBefore(newName, Sheet(destNo).Name);
            }
        }

        /// <summary>Deletes count sheets from sheetNo; ErrorNo tells whether it worked.</summary>
        public void DelSheet(int sheetNo, int count)
        {
            try
            {
                for (int i = 0; i < count; i++)
                {
                    Book.Worksheets.Delete(Sheet(sheetNo));
                }
                if (_sheetNo >= Book.Worksheets.Count)
                {
                    _sheetNo = Book.Worksheets.Count - 1;
                }
                _errorNo = xlErrorNo.XL_SUCCESS;
            }
            catch (Exception)
            {
                _errorNo = xlErrorNo.XL_ERROR;
            }
        }

        /// <summary>Last used column (Width) and row (Height), 0-based, of the current sheet.</summary>
        public Size MaxArea(xlMaxEndPoint point)
        {
            ExcelAddressBase dim = CurrentSheet.Dimension;
            if (dim == null)
            {
                return new Size(0, 0);
            }
            return new Size(dim.End.Column - 1, dim.End.Row - 1);
        }

        /// <summary>One cell of the current sheet.</summary>
        public XlsCell Pos(int col, int row)
        {
            return new XlsCell(this, CurrentSheet, col, row, col, row);
        }

        /// <summary>A range of the current sheet, from (col1, row1) to (col2, row2).</summary>
        public XlsCell Pos(int col1, int row1, int col2, int row2)
        {
            return new XlsCell(this, CurrentSheet, col1, row1, col2, row2);
        }

        /// <summary>A range of the current sheet given as an A1 address, e.g. "E7:O14".</summary>
        public XlsCell Cell(string address)
        {
            ExcelAddressBase a = new ExcelAddressBase(address);
            return new XlsCell(this, CurrentSheet, a.Start.Column - 1, a.Start.Row - 1, a.End.Column - 1, a.End.Row - 1);
        }

        public void RowInsert(int row, int count)
        {
            CurrentSheet.InsertRow(row + 1, count);
        }

        public void RowDelete(int row, int count)
        {
            // One row at a time: EPPlus 4.5.3.3 deleting several rows at once moves some columns'
            // cells by fewer rows than it deletes.
            for (int i = 0; i < count; i++)
            {
                CurrentSheet.DeleteRow(row + 1, 1);
            }
        }

        public void ColumnInsert(int col, int count)
        {
            CurrentSheet.InsertColumn(col + 1, count);
        }

        public void ColumnDelete(int col, int count)
        {
            CurrentSheet.DeleteColumn(col + 1, count);
        }

        /// <summary>Print margins of the current sheet in millimetres.</summary>
        public void Margin(double left, double right, double top, double bottom, double header, double footer)
        {
            ExcelPrinterSettings ps = CurrentSheet.PrinterSettings;
            ps.LeftMargin = ToInch(left);
            ps.RightMargin = ToInch(right);
            ps.TopMargin = ToInch(top);
            ps.BottomMargin = ToInch(bottom);
            ps.HeaderMargin = ToInch(header);
            ps.FooterMargin = ToInch(footer);
        }

        private static decimal ToInch(double mm)
        {
            return (decimal)(mm / 25.4);
        }

        /// <summary>Paper size of the current sheet.</summary>
        public void Size(PaperKind paperKind)
        {
            // The spreadsheet paper codes are the same numbers as PaperKind.
            CurrentSheet.PrinterSettings.PaperSize = (ePaperSize)(int)paperKind;
        }

        /// <summary>Left, centre and right text of the current sheet's footer.</summary>
        public void Footer2(string left, string center, string right, xlHeaderFooterType type)
        {
            ExcelHeaderFooterText text = CurrentSheet.HeaderFooter.OddFooter;
            text.LeftAlignedText = left;
            text.CenteredText = center;
            text.RightAlignedText = right;
        }

        /// <summary>Closes the book, writing it as .xlsx into the stream when save is true.</summary>
        public void CloseBook(bool save, Stream stream)
        {
            if (save)
            {
                _package.SaveAs(stream);
            }
            Dispose();
        }

        /// <summary>Closes the book, writing it as PDF to the file when save is true.</summary>
        public void CloseBook(bool save, string pdfFileName, bool openPdf)
        {
            Dispose();
            if (save)
            {
                // No served package renders a sheet to PDF.
                throw new NotSupportedException("PDF output is not available: " + pdfFileName);
            }
        }

        /// <summary>Closes the book without saving.</summary>
        public void Dispose()
        {
            if (_package != null)
            {
                _package.Dispose();
                _package = null;
            }
            _copied = null;
        }
    }
}
