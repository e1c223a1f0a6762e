// Stand-in for Aspose.Cells.Workbook, WorksheetCollection and Worksheet, written from the callers
// in VALVIRIO.SystemDrawing (ReportAsposeCellsTools: open, fit to page, protect, save as .xlsx or PDF;
// ReportSheetOf_04: a new book that measures wrapped text). EPPlus holds the book.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using OfficeOpenXml;

namespace Aspose.Cells
{
    public class Workbook : IDisposable
    {
        private ExcelPackage _package;

        // A new book with one empty sheet.
        public Workbook()
        {
            _package = new ExcelPackage();
            _package.Workbook.Worksheets.Add("Sheet1");
            Worksheets = new WorksheetCollection(_package);
        }

        public Workbook(string file)
        {
            if (!File.Exists(file)) throw new FileNotFoundException("Workbook not found.", file);
            _package = new ExcelPackage(new FileInfo(file));
            Worksheets = new WorksheetCollection(_package);
        }

        public WorksheetCollection Worksheets { get; private set; }

        /// <summary>
        /// Writes the EPPlus package as .xlsx whatever the extension, whereas Aspose.Cells chooses
        /// the save format from the file name's extension.
        /// </summary>
        public void Save(string fileName)
        {
            _package.SaveAs(new FileInfo(fileName));
        }

        public void Save(string fileName, PdfSaveOptions saveOptions)
        {
            if (saveOptions == null || saveOptions.SaveFormat != SaveFormat.Pdf) throw new NotSupportedException("Only PDF output is supported.");
            CellsPdfRenderer.Render(_package.Workbook, fileName);
        }

        public void Dispose()
        {
            if (_package != null) _package.Dispose();
            _package = null;
        }
    }

    public class WorksheetCollection : IEnumerable
    {
        private readonly List<Worksheet> _sheets = new List<Worksheet>();

        internal WorksheetCollection(ExcelPackage package)
        {
            foreach (ExcelWorksheet sheet in package.Workbook.Worksheets) _sheets.Add(new Worksheet(sheet));
        }

        public Worksheet this[int index]
        {
            get { return _sheets[index]; }
        }

        // Nothing when the book has no sheet of that name.
        public Worksheet this[string sheetName]
        {
            get { return _sheets.Find(s => string.Equals(s.Sheet.Name, sheetName, StringComparison.OrdinalIgnoreCase)); }
        }

        public IEnumerator GetEnumerator()
        {
            return _sheets.GetEnumerator();
        }
    }

    public class Worksheet : IDisposable
    {
        internal readonly ExcelWorksheet Sheet;

        internal Worksheet(ExcelWorksheet sheet)
        {
            Sheet = sheet;
            PageSetup = new PageSetup(sheet);
            Cells = new Cells(sheet);
        }

        public PageSetup PageSetup { get; private set; }

        public Cells Cells { get; private set; }

        // The sheet is protected with EPPlus's default locks (ProtectionType.All), with the password.
        public void Protect(ProtectionType type, string password, string oldPassword)
        {
            // The type and oldPassword arguments are not read here, whereas in Aspose.Cells the
            // type chooses which parts of the sheet the protection covers.
            Sheet.Protection.IsProtected = true;
            if (!string.IsNullOrEmpty(password)) Sheet.Protection.SetPassword(password);
        }

        // Sets the row's height to the tallest of its cells' text, wrapped to the column width
        // where the cell wraps.
        public void AutoFitRow(int rowIndex)
        {
            int row = rowIndex + 1;
            double height = 0;
            if (Sheet.Dimension != null)
            {
                for (int col = 1; col <= Sheet.Dimension.End.Column; col++)
                {
                    ExcelRange cell = Sheet.Cells[row, col];
                    if (string.IsNullOrEmpty(cell.Text)) continue;
                    double width = cell.Style.WrapText ? CellsPdfRenderer.ColumnWidthPoints(Sheet, col) : double.MaxValue;
                    height = Math.Max(height, CellsPdfRenderer.TextHeight(cell, width));
                }
            }
            Sheet.Row(row).Height = height > 0 ? height : Sheet.DefaultRowHeight;
        }

        public void Dispose()
        {
        }
    }

    public class PageSetup
    {
        private readonly ExcelWorksheet _sheet;

        internal PageSetup(ExcelWorksheet sheet)
        {
            _sheet = sheet;
        }

        public int FitToPagesWide
        {
            get { return _sheet.PrinterSettings.FitToWidth; }
            set { _sheet.PrinterSettings.FitToPage = true; _sheet.PrinterSettings.FitToWidth = value; }
        }

        public int FitToPagesTall
        {
            get { return _sheet.PrinterSettings.FitToHeight; }
            set { _sheet.PrinterSettings.FitToPage = true; _sheet.PrinterSettings.FitToHeight = value; }
        }
    }
}
