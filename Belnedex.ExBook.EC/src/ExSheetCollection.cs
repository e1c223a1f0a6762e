/*
 * Holds the ExSheet wrappers of one ExBook, keyed by sheet name, and keeps the shared XlsxCreator
 * in step with them. Removing an item deletes the workbook sheet, and Copy duplicates a workbook
 * sheet and adds a wrapper for it. ActiveItem and ExSheet.Activate call each other, each guarded
 * by its own flag, so whichever side starts a switch completes it once.
 */
using System.Collections.ObjectModel;
using ExcelCreator6;

namespace Belnedex.ExBook.EC
{
    public class ExSheetCollection : KeyedCollection<string, ExSheet>
    {
        #region Declare
        // メンバ変数
        // 所属ブックインスタンス
        private ExBook _book;
        // アクティブアイテム
        private ExSheet _activeItem = null;
        // アクティベート中？
        private bool _activating = false;
        #endregion

        public ExSheetCollection(ExBook book)
        {
            this._book = book;
        }
        #region アクセサ追加
        public ExBook Book
        {
            get { return this._book; }
        }

        public XlsxCreator XlBook
        {
            get { return this._book.XlBook; }
        }

        public ExSheet ActiveItem
        {
            get { return this._activeItem; }
            // Null clears the active item without touching the workbook. Any other sheet is
            // activated first, and its Activate call back into this setter is skipped because
            // _activating is set.
            set
            {
                // 指定アイテムが保持項目と違うかつ かつ アクティベート中でない場合
                if (value != this._activeItem && this._activating == false)
                {
                    // アクティベート中を true
                    this._activating = true;

                    if (value != null)
                    {
                        value.Activate();

                    }

                    // 指定アイテムを _activeItem に
                    this._activeItem = value;

                    // アクティベート中を false
                    this._activating = false;
                }
            }
        }
        #endregion

        /// <summary>
        /// Keys follow Text, so a rename has to go through ExSheet.Text, which reinserts the item.
        /// </summary>
        protected override string GetKeyForItem(ExSheet item)
        {
            return item.Text;
        }

        /// <summary>
        /// Uses the collection index as the workbook sheet index. The wrapper is removed only when
        /// DelSheet reports XL_SUCCESS; if DelSheet throws, the exception is swallowed and the item
        /// remains.
        /// </summary>
        protected override void RemoveItem(int index)
        {
            try
            {
                XlBook.DelSheet(index, 1);

                if (XlBook.ErrorNo == xlErrorNo.XL_SUCCESS)
                {
                    // 成功したら基本クラスの処理をおこなう
                    base.RemoveItem(index);
                }

            }
            catch
            {
            }
        }

        public ExSheet Copy(ExSheet sourceSheet, string newSheetName)
        {
            return this.Copy(sourceSheet, newSheetName, null, null);
        }

        public ExSheet Copy(ExSheet sourceSheet, string newSheetName, ExSheet insertAfterSheet)
        {
            return this.Copy(sourceSheet, newSheetName, insertAfterSheet, null);
        }

        public ExSheet Copy(ExSheet sourceSheet, string newSheetName, ExSheet insertAfterSheet, ExSheet insertBeforeSheet)
        {

            ExSheet sheet = null;

            //追加先シート番号を確保
            int addSheetNo = this.Count;//初期化

            // 挿入する直後のシート指定が有る場合
            if (insertAfterSheet != null)
            {
                // 挿入する直後のシート指定で処理
                addSheetNo = XlBook.SheetNo2(insertAfterSheet.Text);
            }
            // 挿入する直前のシート指定が有る場合
            else if (insertBeforeSheet != null)
            {
                // 挿入する直後のシートがあるので+1しなければならない
                addSheetNo = XlBook.SheetNo2(insertBeforeSheet.Text) + 1;
            }
       
           

            // The workbook copy must exist before the ExSheet is built, because its constructor
            // looks the name up and scans that sheet.
            XlBook.CopySheet(XlBook.SheetNo2(sourceSheet.Text), addSheetNo, newSheetName);

            // コピー先ExSheetインスタンス生成
            sheet = new ExSheet(this, newSheetName);

            // 挿入位置
            if (insertAfterSheet != null || insertBeforeSheet != null)
            {
                // コレクションへ追加
                this.Insert(addSheetNo, sheet);
            }
            else
            {
                //挿入位置が指定されていないケース
                // コレクションへ追加
                this.Add(sheet);
            }

            // コピー元の情報を取り込む
            sheet.Import(sourceSheet);

            // 文字列を変更
            sheet.Text = newSheetName;

            return sheet;
        }
    }
}
