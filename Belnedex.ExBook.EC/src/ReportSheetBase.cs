/*
 * Base for the report sheets a ReportBook holds. Subclasses implement UpdateSheet to write their
 * data into an ExSheet and set the name that ReportBook uses for lookups. Each sheet also carries
 * a page number object and a back-reference that ReportBook.Add assigns. SetCellBorder draws a
 * black edge on one cell and repeats it on the facing edge of the neighbouring cell.
 */
using System;
using ExcelCreator;
using System.Drawing;


namespace Belnedex.ExBook.EC
{
    /// <summary>
    /// レポートシート
    /// </summary>
    [Serializable]
    public abstract class ReportSheetBase
    {
        /// <summary>
        /// SheetName has no setter, so derived classes must assign this field; otherwise the name
        /// stays empty.
        /// </summary>
        protected string _sheetName = "";
        protected ReportBook _reportBook;
        private PageNumber _pageNumber;

        public ReportSheetBase(PageNumber pageNumber)
        {
            _pageNumber = pageNumber;
        }

		// シートにデータをセットする
        public abstract bool UpdateSheet(ExSheet sheet);

        public ReportBook ReportBook
        {
            get { return _reportBook; }
            // The setter is internal, so only code in this assembly, such as ReportBook.Add, links
            // a sheet to a book.
            internal set { _reportBook = value; }
        }

        public string SheetName
        {
            get { return _sheetName; }
        }

        public PageNumber PageNumber
        {
            get { return _pageNumber; }
            set { _pageNumber = value; }
        }

        /// <summary>
        /// 結合セルの線だけは作れなかったので・・・
        /// </summary>
        public void SetCellBorder(ExSheet exsheet , int row, int col, ExSheet.Borders border, ExSheet.BorderStyles line)
        {
            exsheet.SetLineStyle(row, col, border, line, Color.Black);

            // The same line is set on the adjacent cell's facing side, so Bottom at row 5, column
            // 3 also sets Top at row 6, column 3. Any other Borders value gets only the first
            // call.
            switch (border)
            {
                case ExSheet.Borders.Bottom:
                    exsheet.SetLineStyle(row + 1, col, ExSheet.Borders.Top, line, Color.Black);
                    break;
                case ExSheet.Borders.Top:
                    exsheet.SetLineStyle(row - 1, col, ExSheet.Borders.Bottom, line, Color.Black);
                    break;
                case ExSheet.Borders.Left:
                    exsheet.SetLineStyle(row, col - 1, ExSheet.Borders.Right, line, Color.Black);
                    break;
                case ExSheet.Borders.Right:
                    exsheet.SetLineStyle(row, col + 1, ExSheet.Borders.Left, line, Color.Black);
                    break;
                default: break;
            }
        }
    }
}
