/*
 * Wraps one XlsxCreator workbook object together with a sheet list and an error log. Open loads a
 * file and rebuilds the sheet list from the workbook's sheet names; SaveAs, SavePdf or Close then
 * end the session, and each clears the stored path that IsBookOpened reads. Failures are appended
 * to Errors, which nothing here clears; Open and SavePdf also rethrow, while SaveAs only returns
 * false.
 */
using System;
using System.Collections.Generic;

namespace Belnedex.ExBook.EC
{
    /// <summary>
    /// Bookクラス
    /// </summary>
    public class ExBook
    {
        private ExcelCreator6.XlsxCreator _xlbook;
        private ExSheetCollection _sheets;
        private List<string> _errors;

        /// <summary>
        /// Holds the path of the open book; a non-empty value is what IsBookOpened treats as open.
        /// </summary>
        private string _bookName = "";

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ExBook()
        {
            this._xlbook = new ExcelCreator6.XlsxCreator();
            // The KeyWord and ScaleMode set here are repeated in Open's failure path so that a
            // replacement instance is configured the same way.
            this._xlbook.KeyWord = "\x1";
            // The collection receives this book as its owner.
            this._sheets = new ExSheetCollection(this);
            this._errors = new List<string>();
            this._xlbook.ScaleMode = ExcelCreator6.xlScaleMode.xlScaleA4;
        }

        /// <summary>
        /// シート一覧
        /// </summary>
        public ExSheetCollection Sheets
        {
            get { return this._sheets; }
        }

        /// <summary>
        /// ExcelCreator6
        /// </summary>
        public ExcelCreator6.XlsxCreator XlBook
        {
            get { return this._xlbook; }
        }

        /// <summary>
        /// エラー
        /// </summary>
        public List<string> Errors
        {
            get { return this._errors; }
        }

        /// <summary>
        /// Book開く
        /// </summary>
        public bool Open(string filePath)
        {
            bool ret = false;
            try
            {
                this._xlbook.OpenBook(filePath);
                this._bookName = filePath;

                //	シート一覧作成
                this._sheets.Clear();
                // The list is rebuilt from the name at each index via SheetName2, replacing sheets
                // from any earlier book.
                for (int i = 0; i < this._xlbook.SheetCount; i++)
                {
                    ExSheet sheet = new ExSheet(this._sheets, this._xlbook.SheetName2(i));
                    this._sheets.Add(sheet);
                }
                ret = true;
            }
            catch (Exception e)
            {
                this.Errors.Add(e.Message);
                this._bookName = "";
                //Bookを閉じる
                this._xlbook.Dispose();
                this._xlbook = new ExcelCreator6.XlsxCreator();
                this._xlbook.KeyWord = "\x1";
                this._xlbook.ScaleMode = ExcelCreator6.xlScaleMode.xlScaleA4;

                throw e;
            }

            return ret;
        }

        /// <summary>
        /// 名前を付けて保存
        /// </summary>
        public bool SaveAs(string saveBookName)
        {
            bool ret = false;
            // The stream is created only when a book is open, so the target file is left untouched
            // when false is returned for that reason.
            if (!this.IsBookOpened())
            {
                return ret;
            }
            // FileMode.Create creates or truncates the target; an exception here is outside the
            // try and reaches the caller instead of Errors.
            System.IO.FileStream FS = new System.IO.FileStream(saveBookName, System.IO.FileMode.Create);
            try
            {
                if (this.IsBookOpened())
                {
                    this._xlbook.CloseBook(true, FS);
                    ret = true;
                }
            }
            catch (Exception e)
            {
                this.Errors.Add(e.Message);
            }
            finally
            {
                // The stream is closed and the path cleared even when saving fails, so afterwards
                // the book no longer counts as open.
                FS.Close();
                this._bookName = "";
            }
            return ret;
        }

        /// <summary>
        /// PDF名前を付けて保存
        /// </summary>
        public bool SavePdf(string filePath)
        {
            bool ret = false;
            try
            {
                // Errors are logged and rethrown rather than turned into false, and the path is
                // cleared only when CloseBook succeeds.
                this._xlbook.CloseBook(true, filePath, false);
                this._bookName = "";
                ret = true;
            }
            catch (Exception e)
            {
                this.Errors.Add(e.Message);
                throw e;
            }
            return ret;
        }

        /// <summary>
        /// 閉じる
        /// </summary>
        public void Close()
        {
            // No replacement instance is created here, unlike Open's failure path, so XlBook keeps
            // returning the disposed object.
            this._xlbook.Dispose();
            this._bookName = "";
        }

        /// <summary>
        /// Bookが開かれているか調べる
        /// </summary>
        public bool IsBookOpened()
        {
            // This tracks only the path stored by Open; it is reset after SaveAs, SavePdf or
            // Close.
            return (this._bookName.Length > 0);
        }
    }
}
