/*
 * Wraps an ExcelCreator ExBook built from a template workbook. Open copies the template to a
 * temporary file and opens that copy, the caller then writes it out with SaveAs or SavePdf, and
 * Close deletes the temporary file and closes the book. Alongside this, it keeps an ordered list
 * of ReportSheetBase objects, and Add sets each sheet's back-reference to this book. Open must run
 * before SaveAs, SavePdf or SetActiveSheetNo, because they use _exBook, which is null until Open
 * and is set to null again by Close.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using ExcelCreator;

namespace Belnedex.ExBook.EC
{
    /// <summary>
    /// レポートブック
    /// </summary>
    [Serializable]
    public class ReportBook 
    {
        /// <summary>
        /// Kept in insertion order, and names are not checked, so several sheets may share one
        /// name.
        /// </summary>
        List<ReportSheetBase> _sheets;

		// テンプレート名
        private string _templateFileName = "";
        public string TemplateFileName { get { return _templateFileName; } }

        // エクセルファイル名
        private string _outputFileName = "";

        // テンポラリーファイル名
        private string _tempFilePath = "";

        // シート数
        public int SheetsCount { get { return _sheets.Count; } }

        // エクセルブック
        private ExBook _exBook;
        public ExBook ExBook { get { return _exBook; } } 

        public ReportBook(string templateFileName, string outputFileName)
		{
            _templateFileName = templateFileName;
            _outputFileName = outputFileName;
            _sheets = new List<ReportSheetBase>();
		}

        public string GetOutputFileName()
        {
            string fileName = "";

            // GetExtension includes the dot. If there is an extension, the name is returned
            // unchanged, directory part included. Otherwise only the base name plus .xlsx is
            // returned, so "report" gives "report.xlsx".
            string path = Path.GetExtension(_outputFileName);

            if (path.Length > 0)
            {
                fileName = _outputFileName;
            }
            else
            {
                fileName = Path.GetFileNameWithoutExtension(_outputFileName) + ".xlsx";
            }

            return fileName;
        }

        public string GetOutputPdfFileName()
        {
            // Directory and extension are always dropped, so both "report.xlsx" and "report" give
            // "report.pdf".
            return Path.GetFileNameWithoutExtension(_outputFileName) + ".pdf";
        }

        public void Open()
        {
            string tempPath = "";
            // Failures here only show a message and execution continues. If the copy fails after
            // the temp file exists, tempPath still names it, so Close can delete it.
            try
            {
                tempPath = Path.GetTempFileName();
                File.Copy(this.TemplateFileName, tempPath, true);
                // Clears attributes such as read-only that the copy takes over from the template,
                // so the temp file can be written and later deleted.
                File.SetAttributes(tempPath, FileAttributes.Normal);
            }
            catch (Exception ex)
            {
                MessageBox.Show("テンポラリーファイルを作成できませんでした。" + Environment.NewLine + Environment.NewLine + ex.Message
                    , Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            try
            {
                // The ExBook is assigned before Open runs, so even if opening fails, _exBook is
                // non-null and Close still calls its Close.
                _exBook = new ExBook();
                _exBook.Open(tempPath);

            }
            catch (Exception ex)
            {
                MessageBox.Show("エクセルファイルを開けませんでした。" + Environment.NewLine + Environment.NewLine + ex.Message
                    , Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Stored even after a failure, so Close deletes whatever temp file was created.
            _tempFilePath = tempPath;
        }

        public void SaveAs(string outputFolderPath)
        {
            try
            {
                // Path.Combine returns the second part alone when it is rooted, so a rooted output
                // name ignores outputFolderPath.
                string fileName = Path.Combine(outputFolderPath, this.GetOutputFileName());
                _exBook.SaveAs(fileName);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void SavePdf(string outputFolderPath)
        {
            try
            {
                string fileName = Path.Combine(outputFolderPath, this.GetOutputPdfFileName());
                _exBook.SavePdf(fileName);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void Close()
        {
            // Errors while deleting are swallowed, so the ExBook is still closed after them.
            if (_tempFilePath != null && _tempFilePath != "")
            {
                try
                {
                    if (File.Exists(_tempFilePath))
                    {
                        File.Delete(_tempFilePath);
                    }
                }
                catch
                {
                    // 何もしない
                }
            }

            if (_exBook != null)
            {
                _exBook.Close();
                // Clearing the field makes a second Close skip the ExBook. The temp path is kept,
                // but the File.Exists check prevents a second delete.
                _exBook = null;
            }
        }

        public void Add(ReportSheetBase sheet)
        {
            // A sheet added twice appears twice in the list, and its back-reference always points
            // to the last book it was added to.
            sheet.ReportBook = this;
            _sheets.Add(sheet);
        }

        public void AddRange(IEnumerable<ReportSheetBase> sheets)
        {
            foreach (ReportSheetBase b in sheets)
            {
                Add(b);
            }
        }

        public bool Contains(string sheetName)
        {
            foreach (ReportSheetBase val in _sheets)
            {
                if (val.SheetName == sheetName)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns the live list, not a copy. Sheets added through it bypass Add, so their
        /// ReportBook stays unset.
        /// </summary>
        public List<ReportSheetBase> Sheets()
        {
            return _sheets;
        }

        public ReportSheetBase Sheets(int index)
        {
            return _sheets[index];
        }

        /// <summary>
        /// Returns the first sheet with this name in list order, or null if none matches.
        /// </summary>
        public ReportSheetBase Sheets(string sheetName)
        {
            foreach (ReportSheetBase val in _sheets)
            {
                if (val.SheetName == sheetName)
                {
                    return val;
                }
            }

            return null;
        }

        public void RemoveAt(int index)
        {
            _sheets.RemoveAt(index);
        }

        public void Remove(string sheetName)
        {
            // Removes every sheet with the name. The i-- re-checks the slot the next element
            // shifted into: with names A, A, B, removing A clears both entries.
            for (int i = 0; i < _sheets.Count; i++)
            {
                if (_sheets[i].SheetName == sheetName)
                {
                    _sheets.RemoveAt(i);
                    i--;
                }
            }
        }

        public void Remove(ReportSheetBase sheet)
        {
            // Removes only the first occurrence, and the sheet's ReportBook reference is left as
            // it was.
            _sheets.Remove(sheet);
        }

        /// <summary>
        /// 指定のシートをアクティブにする
        /// </summary>
        public void SetActiveSheetNo(int index)
        {
            // The index refers to the ExBook's own sheets, not to _sheets. An index past the end
            // is ignored without any error.
            if (_exBook.Sheets.Count > index)
            {
                _exBook.Sheets.ActiveItem = _exBook.Sheets[index];
            }
        }
    }
}
