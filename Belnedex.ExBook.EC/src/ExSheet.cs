/*
 * Wraps one worksheet of an ExcelCreator XlsxCreator workbook, which is shared by every sheet of
 * an ExSheetCollection, and lets callers address template cells by number instead of by position.
 * On construction the sheet scans its used area for cells holding "#" followed by digits, records
 * each number's row and column, and then clears those marker cells. SetValue, SetImage, GetStyle
 * and Cell resolve a number to a cell, shifted down by the active page offset. AddPage copies the
 * template block below the last page and moves that offset, so the same numbers fill the next
 * page. The XlsxCreator keeps one current sheet, so each method calls Activate before touching
 * cells.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Drawing;
using System.IO;
using ExcelCreator6;

namespace Belnedex.ExBook.EC
{
    public class ExSheet
    {
        #region Declare
        // プロパティ格納用
        protected ExSheetCollection _ownerCollection;
        /// <summary>
        /// Sheet name; it is both the key in the owner collection and the name passed to SheetNo2
        /// to find this sheet's workbook index.
        /// </summary>
        protected string _text = "";
        /// <summary>
        /// Maps each marker number found by CreateCellAddresses to its zero-based template row and
        /// column on the first page; stored rows never include the page offset.
        /// </summary>
        private Dictionary<int, CellAddress> _cellAddresses = new Dictionary<int, CellAddress>();
        /// <summary>
        /// Absolute cells written while only one vertical page exists, kept so ClearPageValues can
        /// blank their copies after AddPage duplicates page one.
        /// </summary>
        private List<CellAddress> _cellAddressesOfPage1 = new List<CellAddress>();
        /// <summary>
        /// Set while Activate runs, so the ActiveItem setter's call back into Activate returns at
        /// once instead of recursing.
        /// </summary>
        private bool _activating = false;
        /// <summary>
        /// Rows and columns of the template block, taken from the used area at attach time; they
        /// bound the marker scan and size every page copy.
        /// </summary>
        private int _pageRows = 0;
        private int _pageCols = 0;
        /// <summary>
        /// PageCount multiplies the two counts; AddPage advances only the vertical one.
        /// </summary>
        private int _pageCountOfHorizon = 1;
        private int _pageCountOfVertical = 1;
        /// <summary>
        /// After each AddPage this equals PageRows times (PageCountOfVertical − 1); with 5 template
        /// rows the third page gives 10.
        /// </summary>
        private int _activePageOffsetRow = 0; // 印刷対象ページのセルアドレスオフセット行
        /// <summary>
        /// Created on the first read of BreakCols.
        /// </summary>
        private BreakColCollection _breakCols = null;
        /// <summary>
        /// Read only by SetMargin, which rotates the margins when this is Landscape.
        /// </summary>
        private PageOrientations _pageOrientation = PageOrientations.Portrait;

        // 保護定数
        protected static class Constants
        {
            // セル内情報格納時の先頭文字"#"
            public static readonly string CellDataChar = "#";
        }

        // 下罫線情報
        public enum BorderStyles
        {
            DashDot,                // ダッシュ - ドット
            DashDotDot,             // ダッシュ - ドット - ドット
            Dashed,                 // ダッシュ
            Dotted,                 // ドット
            Double,                 // 二重線
            Hair,                   // 細線
            Medium,                 // 中線
            MediumDashDot,          // 中線：ダッシュ - ドット
            MediumDashDotDot,       // 中線：ダッシュ - ドット - ドット
            MediumDashed,           // 中線：ダッシュ
            None,                   // 罫線なし
            SlantDashDot,           // 斜線 - ダッシュ - ドット
            Thick,                  // 太線
            Thin                    // 細線
        }

        // 罫線の位置
        public enum Borders
        {
            Top = 1,        // 上罫線
            Bottom,         // 下罫線
            Left,           // 左罫線
            Right,          // 右罫線
            /// <summary>
            /// SetLineStyle handles All as four separate single-side calls.
            /// </summary>
            All             // 上下左右の罫線
        }

        // 改ページ列情報
        public class BreakColCollection : List<int>
        {
            #region  Construct

            /// <summary>
            /// Sheet whose marker map AddCellKey uses to turn a number into a column.
            /// </summary>
            private ExSheet _exSheet = null;

            public BreakColCollection(ExSheet exSheet)
            {
                this._exSheet = exSheet;
            }

            #endregion

            #region Member Methods

            /// <summary>
            /// Columns are zero-based; AddPage puts a break at each listed column on the first row
            /// of every new page.
            /// </summary>
            public void Add(int col)
            {
                // 指定された値を追加する
                base.Add(col);
            }

            /// <summary>
            /// An unknown marker number makes GetCol return 0, so column 0 is added.
            /// </summary>
            public void AddCellKey(int cellKey)
            {
                // セルキー指定で改ページする列を追加する
                base.Add(_exSheet.GetCol(cellKey));
            }
            #endregion
        }

        // 構造体
        // セル枠構造体
        public struct CellAddress
        {
            /// <summary>
            /// Zero-based row and column pair; being a struct it is copied on assignment, and the
            /// second constructor makes the explicit copies that Import uses.
            /// </summary>
            private int _row;
            private int _column;

            public CellAddress(int row, int col)
            {
                _row = row;
                _column = col;
            }

            public CellAddress(CellAddress item)
            {
                _row = item.Row;
                _column = item.Column;
            }

            public int Row
            {
                get { return _row; }
                set { _row = value; }
            }

            public int Column
            {
                get { return _column; }
                set { _column = value; }
            }
        }
        // 印刷ページ向きの定数
        // （PageOrientation プロパティ　設定可能な値）

        public enum PageOrientations
        {
            Portrait = 0,   // Portrait - 縦向き
            Landscape = 1   // Landscape - 横向き
        }

        #endregion

        #region Construct

        /// <summary>
        /// The name must match an existing workbook sheet, because AttachSheet and Activate look it
        /// up with SheetNo2.
        /// </summary>
        public ExSheet(ExSheetCollection ownerCollection, string text)
        {
            this._ownerCollection = ownerCollection;
            this._text = text;
            // 自分のXlsxCreatorInstanceのBook内のシートをアクティベートする。                   
            AttachSheet(text);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Order matters: the size must be known before CreateCellAddresses scans, and the scan
        /// must finish before ClearPageValues blanks the markers whose text it reads.
        /// </summary>
        private void AttachSheet(string text)
        {
            // シート番号をExcelBook内のシート番号を割り当てる。
            XlBook.SheetNo = XlBook.SheetNo2(text);

            // セルの配置情報を取得
            Size matrix = XlBook.MaxArea(xlMaxEndPoint.xarMaxPoint);

            // 行、桁数取得。マトリックスは0始まりなので＋１する
            this.PageRows = matrix.Height + 1;
            this.PageCols = matrix.Width + 1;

            // セルアドレスの作成
            CreateCellAddresses();

            // 印刷する行から値を全クリアする
            this.ClearPageValues();
        }

        // セルアドレス（行、列）を作成
        protected void CreateCellAddresses()
        {

            // Rebuilds the map from scratch by reading every cell of the template block, row by
            // row. For example "#12" registers key 12 at that cell, while "#", "#1a" and "12" are
            // ignored. When a number appears twice, the first hit in row-major order (top row
            // first, then left to right) is kept.
            XlsxCreator xlBook = this.XlBook;

            // Activate first, so the shared workbook's sheet number points at this sheet before
            // any Pos is read.
            this.Activate();

            // ハッシュテーブル
            _cellAddresses.Clear();

            // 行数（印刷範囲の変換）
            for (int r = 0; r < this._pageRows; r++)
            {
                // 列数（印刷範囲の変換）
                for (int c = 0; c < this._pageCols; c++)
                {
                    // セル内容取得
                    string cellValue = xlBook.Pos(c, r).Str;

                    // セル内容が""または null 場合はなにもしない
                    if (cellValue != null && cellValue.Length >= 2)
                    {
                        // ◆ セル内容の先頭文字が "#" かつ 2文字目以降数値で、ハッシュテーブルに添え字が登録されていない場合
                        if (cellValue.Substring(0, 1) == Constants.CellDataChar && Regex.IsMatch(cellValue.Substring(1), "^[0-9]+$"))
                        {
                            // 添え字
                            int subscript = ConvertValue.ToInt(cellValue.Substring(1));

                            // 未登録ＫＥＹの場合
                            if (_cellAddresses.ContainsKey(subscript) == false)
                            {
                                // ハッシュテーブルに登録
                                // 現在の行、桁　数値型定数
                                _cellAddresses.Add(subscript, new CellAddress(r, c));
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Makes this the workbook's current sheet by setting both ActiveSheet and SheetNo to its
        /// index, then records itself as the collection's ActiveItem. When it is already active,
        /// only the comparison runs. Setting ActiveItem calls back into Activate; the _activating
        /// flag makes that inner call return, and the collection's own flag stops the reverse loop.
        /// </summary>
        public void Activate()
        {
            // 現在のアクティブ項目でない かつ アクティベート中でない場合
            if ((this._ownerCollection.ActiveItem != this) && (this._activating == false))
            {
                // アクティベート中を true
                this._activating = true;

                // t自分の所属シートコレクションのシート番号を取得
                int sheetNo = this._ownerCollection.XlBook.SheetNo2(this._text);

                // アクティブシートとシート番号を設定
                this._ownerCollection.XlBook.ActiveSheet = sheetNo;
                this._ownerCollection.XlBook.SheetNo = sheetNo;

                // 自分の所属シートコレクションのアクティブ項目を自分に設定する
                this._ownerCollection.ActiveItem = this;

                // アクティベート中を false
                this._activating = false;
            }
        }

        // シート名
        public string Text
        {
            get { return _text; }
            // A rename is ignored when the name is unchanged, when the sheet has no owner, or when
            // another item already uses the new name.
            set
            {
                // 名前が変わり、所属コレクションに同名のシートが無い場合
                if (value != _text && _ownerCollection != null && !_ownerCollection.Contains(value))
                {
                    // コレクションのキーを付け替える
                    if (_ownerCollection.Contains(_text))
                    {
                        // The item is taken out and reinserted at the same index because a
                        // KeyedCollection computes the key from GetKeyForItem when an item is
                        // inserted; _text changes in between, so the new key is the new name.
                        int index = _ownerCollection.IndexOf(this);
                        _ownerCollection.Remove(_text);
                        _text = value;
                        _ownerCollection.Insert(index, this);
                    }
                    _text = value;
                }
            }
        }

        // 改ページ列
        public BreakColCollection BreakCols
        {
            get
            {
                if (_breakCols == null)
                {
                    _breakCols = new BreakColCollection(this);
                }
                return _breakCols;
            }
        }

        /// <summary>
        /// Appends one more vertical page by copying the template block (rows 0 to PageRows − 1,
        /// columns 0 to PageCols − 1) directly below the last page, then makes the copy the active
        /// page. The copy also carries whatever was written on page one, so ClearPageValues then
        /// blanks the marker cells and the recorded page-one cells at the new offset.
        /// </summary>
        public void AddPage()
        {
            // 自分のブックインスタンスを取得
            XlsxCreator xl = this.XlBook;

            // シートをアクティベート
            this.Activate();

            // シート全体のコピー
            xl.Pos(0, 0, _pageCols - 1, _pageRows - 1).Copy();
            // With 5 template rows and one page, the paste lands at row 5; the next call pastes at
            // row 10.
            xl.Pos(0, _pageRows * _pageCountOfVertical).Paste();
            // 行高さコピー
            for (int r = 0; r < _pageRows; r++)
            {
                // 行高さ取得
                double RowHight = xl.Pos(0, r).RowHeight;

                // Row heights are copied one by one, from each template row to the matching row of
                // the new page.
                xl.Pos(0, _pageRows * _pageCountOfVertical + r).RowHeight = RowHight;
            }

            // 改ページ設定
            if (_pageCountOfHorizon != 1 || BreakCols.Count != 0)
            {
                // Each listed column gets a page break on the first row of the new page.
                foreach (int breakCol in BreakCols)
                {
                    // 貼り付けセルに改ページを設定
                    xl.Pos(breakCol, _pageRows * _pageCountOfVertical).Break = true;
                }
            }

            // 印刷範囲ページカウントをカウントアップ
            this._pageCountOfVertical = this._pageCountOfVertical + 1;

            // 印刷ページ行オフセット計算
            this._activePageOffsetRow = this._pageRows * (this._pageCountOfVertical - 1);

            // 印刷する行から値を全クリアする
            this.ClearPageValues();
        }

        // ページ列数（横）
        public int PageCountOfHorizon
        {
            get { return _pageCountOfHorizon; }
            set { _pageCountOfHorizon = value; }
        }

        // ページ行数（縦）
        public int PageCountOfVertical
        {
            // Setting this directly does not move ActivePageOffsetRow; only AddPage and Import
            // change the offset.
            get { return _pageCountOfVertical; }
            set { _pageCountOfVertical = value; }
        }

        /// <summary>
        /// For example, 2 pages across by 3 down gives 6.
        /// </summary>
        public int PageCount
        {
            get { return _pageCountOfHorizon * _pageCountOfVertical; }
        }

        /// <summary>
        /// Blanks every marker cell and every cell recorded in _cellAddressesOfPage1, on the active
        /// page. At construction the offset is 0, so this erases the "#n" text of the template
        /// itself.
        /// </summary>
        protected void ClearPageValues() {

            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            foreach (CellAddress ca in this._cellAddresses.Values)
            {
              
                xlBook.Pos(ca.Column, ca.Row + _activePageOffsetRow).Clear(xlClearMode.xlCNull);
                
            }

            foreach (CellAddress ca in this._cellAddressesOfPage1)
            {
               
                xlBook.Pos(ca.Column, ca.Row + _activePageOffsetRow).Clear(xlClearMode.xlCNull);

            }


        }

        /// <summary>
        /// Copies sourceRowCount rows, across columns 0 to PageCols − 1, to destRowIndex. When
        /// isInsert is true, that many blank rows are first inserted at the destination; otherwise
        /// the destination rows are overwritten. Row heights are copied afterwards.
        /// </summary>
        public void CopyRow(int sourceRowIndex, int sourceRowCount, int destRowIndex, bool isInsert)
        {
            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            if (isInsert)
            {
                xlBook.RowInsert(destRowIndex, sourceRowCount);

                // Inserting at or above the source pushes the source down. Example: source 3,
                // count 2, dest 1 inserts two rows at 1, so the source now sits at rows 5–6 and is
                // pasted into 1–2. The shifted index is also used for the row heights below.
                if (sourceRowIndex >= destRowIndex)
                {
                    // 貼り付け元範囲：挿入行数分下へずれた元の行（sourceRowCount行コピー）。行高さもその行から取る
                    sourceRowIndex += sourceRowCount;
                    xlBook.Pos(0, sourceRowIndex, this._pageCols - 1, sourceRowIndex + sourceRowCount - 1).Copy();

                    // 挿入要求行から
                    xlBook.Pos(0, destRowIndex, this._pageCols - 1, destRowIndex + sourceRowCount - 1).Paste();
                }
                else
                {
                    // 貼り付け元の範囲でコピーする
                    xlBook.Pos(0, sourceRowIndex, this._pageCols - 1, sourceRowIndex + sourceRowCount - 1).Copy();
                    xlBook.Pos(0, destRowIndex, this._pageCols - 1, destRowIndex + sourceRowCount - 1).Paste();
                }
            }
            else
            {
                // 指定された行範囲の行を貼り付け元の範囲でコピーする
                xlBook.Pos(0, sourceRowIndex, this._pageCols - 1, sourceRowIndex + sourceRowCount - 1).Copy();

                // 挿入位置に貼り付け
                xlBook.Pos(0, destRowIndex, this._pageCols - 1, destRowIndex + sourceRowCount - 1).Paste();
            }

            // 行高さをコピー
            for (int r = 0; r < sourceRowCount; r++)
            {
                // コピー元の行高取得
                double RowHight = XlBook.Pos(0, sourceRowIndex + r).RowHeight;

                // コピー先の行へ適用
                XlBook.Pos(0, destRowIndex + r).RowHeight = RowHight;
            }
        }

        // 改ページ
        public void SetPageBreak(int row, int col)
        {
            // Sets a break at the given cell, then removes the top border along that row across
            // the template width. It goes through SetLineStyle, which only changes a top edge when
            // the row lies within the used area.
            this.Activate();
            // 設定
            XlBook.Pos(col, row).Break = true;

            // 印刷範囲の列数分
            for (int i = 0; i < _pageCols; i++)
            {
                // 下線外枠設定
                this.SetLineStyle(row, i, Borders.Top, BorderStyles.None, Color.Black);
            }
        }

        public void InsertRow(int insertRowIndex, int insertRowCount)
        {
            XlsxCreator xlBook = this.XlBook;
            this.Activate();
            // Inserted rows take the height of the row just above them; an insert at row 0 leaves
            // the heights unchanged.
            xlBook.RowInsert(insertRowIndex, insertRowCount);

            // 先頭行以降の挿入時
            if (insertRowIndex > 0)
            {
                // 挿入行と上の行は同じ高さにする
                double upRow = xlBook.Pos(0, insertRowIndex - 1).RowHeight;
                xlBook.Pos(0, insertRowIndex, 0, insertRowIndex + insertRowCount - 1).RowHeight = upRow;
            }
        }

        /// <summary>
        /// This method and the other row and column insert and delete methods do not update the
        /// marker map, so numbers keep resolving to the coordinates found at attach time.
        /// </summary>
        public void DeleteRow(int deleteRowIndex, int deleteRowCnt)
        {
            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            xlBook.RowDelete(deleteRowIndex, deleteRowCnt);
        }

        public void InsertColumn(int insertColIndex, int insertColCount)
        {
            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            xlBook.ColumnInsert(insertColIndex, insertColCount);
        }

        public void DeleteColumn(int deleteColIndex, int deleteColCnt)
        {
            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            xlBook.ColumnDelete(deleteColIndex, deleteColCnt);
        }

        /// <summary>
        /// Arguments come column first, matching Pos, unlike most methods here, which take the row
        /// first.
        /// </summary>
        public void JointCell(int startColIndex, int startRowIndex, int endColIndex, int endRowIndex)
        {
            XlsxCreator xlBook = this.XlBook;

            this.Activate();

            // 行インデックスは0始まりなのでそのまま
            xlBook.Pos(startColIndex, startRowIndex, endColIndex, endRowIndex).Attr.Joint = true;
        }

        #region "行カウント"
        // 指定したセルキーの列数
        public int GetCol(int cellKey)
        {
            // 列
            int col = 0;

            CellAddress address;

            // An unknown number leaves col at 0, which cannot be told apart from a marker in
            // column 0; no error is logged.
            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // 列
                col = address.Column;
            }

            return col;
        }

        // 指定したセルキーの行数
        public int GetRow(int cellKey)
        {
            // 行
            int row = 0;

            CellAddress address;

            // As in GetCol, an unknown number gives row 0 and no error is logged.
            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // 行
                row = address.Row;
            }

            return row;
        }

        // 指定したセルキーの行数（アクティブページ行オフセット限定）
        public int GetRowOfActivePage(int cellKey)
        {
            // オフセット行＋セルキーに設定された行
            return ActivePageOffsetRow + GetRow(cellKey);
        }
        #endregion

        #region "印刷ページ行オフセット"
        // 印刷ページ行オフセット
        // （0始まり行換算で印刷ページ数乗行オフセットしている　0->0, 1->5, 2->10 ... ）
        public int ActivePageOffsetRow
        {
            get { return _activePageOffsetRow; }
            // Protected setter; within this class only Import uses it, while AddPage writes the
            // field directly.
            protected set { _activePageOffsetRow = value; }
        }
        #endregion

        #region 全体行・列数
        // 印刷する行数
        public int PageRows
        {
            get { return _pageRows; }
            protected set { _pageRows = value; }
        }

        public int PageCols
        {
            get { return _pageCols; }
            protected set { _pageCols = value; }
        }
        #endregion

        #region  値取得

        public object GetValue(int cellKey)
        {
            return this.GetValue(cellKey, 0, 0);
        }

        /// <summary>
        /// Reads the cell at the marker position plus the offsets, on the active page. An unknown
        /// number returns null without logging an error, unlike SetValue.
        /// </summary>
        public object GetValue(int cellKey, int offsetRow, int offsetCol)
        {
            CellAddress address;

            // 取得値
            object getValue = null;

            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // Example: a marker at row 2, column 3, with offsetRow 1 and a page offset of 10,
                // reads row 13, column 3.
                getValue = GetValueByAddress(address.Row + offsetRow + _activePageOffsetRow, address.Column + offsetCol);
            }

            return getValue;
        }
        #endregion

        #region  値設定

        public void SetValue(int cellKey, object newValue)
        {
            this.SetValue(cellKey, 0, 0, newValue);
        }
        /// <summary>
        /// The decimal overloads convert to double before delegating, so the cell receives a
        /// double.
        /// </summary>
        public void SetValue(int cellKey, decimal newValue)
        {
            this.SetValue(cellKey, 0, 0, (object)Convert.ToDouble(newValue));
        }

        public void SetValue(int cellKey, int offsetRow, int offsetCol, decimal newValue)
        {
            this.SetValue(cellKey, offsetRow, offsetCol, (object)Convert.ToDouble(newValue));
        }

        /// <summary>
        /// Writes at the marker position plus the offsets, on the active page. An unknown number
        /// adds a message to the owning book's Errors list instead of throwing.
        /// </summary>
        public void SetValue(int cellKey, int offsetRow, int offsetCol, object newValue)
        {

            CellAddress address;

            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // 行
                int rowIndex = address.Row + offsetRow + _activePageOffsetRow;

                // 列
                int colIndex = address.Column + offsetCol;

                // 値設定
                SetValueByAddress(rowIndex, colIndex, newValue);

                // Only writes made while there is a single vertical page are recorded, as absolute
                // positions; the list may hold the same cell more than once.
                if (this._pageCountOfVertical == 1)
                {
                    // ページ1ならセルアドレス情報に追加
                    // （ページが2ページ以上になると印刷範囲が広がるのでオフセットが必要になる）
                    _cellAddressesOfPage1.Add(new CellAddress(rowIndex, colIndex));
                }
            }
            else
            {
                // ブック（所属ブック取得）にエラーを登録する
                string msg = "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + cellKey.ToString();
                this._ownerCollection.Book.Errors.Add(msg);
            }
        }

        #endregion

        #region  定位置値取得

        /// <summary>
        /// Takes the row, then the column, and swaps them into Pos, which is column first; no page
        /// offset is applied.
        /// </summary>
        public object GetValueByAddress(int rowIndex, int colIndex)
        {
            this.Activate();
            return XlBook.Pos(colIndex, rowIndex).Value;
        }
        #endregion


        #region  定位置値設定

        /// <summary>
        /// Same row-then-column order as GetValueByAddress, with no page offset.
        /// </summary>
        public void SetValueByAddress(int rowIndex, int colIndex, object newValue)
        {
            this.Activate();
            XlBook.Pos(colIndex, rowIndex).Value = newValue;
        }

        public void SetValueDblStrByAddress(int rowIndex, int colIndex, string newValue)
        {
            if (newValue != null && newValue.Length > 0)
            {
                SetValueByAddress(rowIndex, colIndex, ConvertValue.ToDouble(newValue));
            }
            else
            {
                SetValueByAddress(rowIndex, colIndex, "");
            }
        }
        #endregion

        #region  セルKey値設定

        public void SetValueDblStr(int cellKey, string newValue)
        {
            this.SetValueDblStr(cellKey, 0, 0, newValue);
        }

        /// <summary>
        /// Same parsing rule as SetValueDblStrByAddress, but addressed by marker number, so the
        /// page offset and error logging apply.
        /// </summary>
        public void SetValueDblStr(int cellKey, int offsetRow, int offsetCol, string newValue)
        {
            if (newValue != null && newValue.Length > 0)
            {
                this.SetValue(cellKey, offsetRow, offsetCol, (object)ConvertValue.ToDouble(newValue));
            }
            else
            {
                this.SetValue(cellKey, offsetRow, offsetCol, (object)"");
            }
        }

        #endregion
        #region "オブジェクト間インスタンスコンテンツコピー"
        // ページ向き（横縦）指定
        public PageOrientations PageOrientation
        {
            get { return _pageOrientation; }
            set { _pageOrientation = value; }
        }

        /// <summary>
        /// Copies the source's layout state into this sheet: marker map, page-one list, page
        /// counts, size, page offset, break columns and orientation. Name and owner stay as they
        /// are. ExSheetCollection.Copy calls this because the source cleared its markers when it
        /// attached, so a fresh scan of the copy cannot find them.
        /// </summary>
        public void Import(ExSheet item)
        {
            // ハッシュテーブルの初期化
            this.CellAddresses.Clear();
            // 指定アイテムのハッシュテーブル項目分ループ
            foreach (KeyValuePair<int, CellAddress> pair in item.CellAddresses)
            {
                // Each entry gets its own CellAddress copy, so the two sheets' maps are
                // independent.
                this.CellAddresses.Add(pair.Key, new CellAddress(pair.Value));
            }

            this.CellAddressesOfPage1.Clear();
            foreach (CellAddress ca in item.CellAddressesOfPage1)
            {
                this.CellAddressesOfPage1.Add(new CellAddress(ca));
            }

            this.PageCountOfHorizon = item.PageCountOfHorizon;
            this.PageCountOfVertical = item.PageCountOfVertical;
            this.PageRows = item.PageRows;
            this.PageCols = item.PageCols;

            this.ActivePageOffsetRow = item.ActivePageOffsetRow;

            // The BreakCols getter creates the collection if needed, so Clear works even on a
            // sheet that never had a break.
            this.BreakCols.Clear();
            this.BreakCols.AddRange(item.BreakCols);

            this.PageOrientation = item.PageOrientation;

        }
        #endregion
        #region "印刷範囲の設定した余白をipm（1/1000インチ）単位に変換して適用する"
        /// <summary>
        /// Sends six margins to the workbook's Margin call in the order left, right, top, bottom,
        /// header, footer. Values arrive in the portrait sense; for Landscape the four sides are
        /// rotated, and header and footer are shifted by the difference between the swapped sides.
        /// </summary>
        public void SetMargin(PrintPageMargin margin)
        {
            // ページ設定を適用する値を格納する変数
            PrintPageMargin appliedMargin = margin.Clone();

            // 指定された余白の向きに応じて設定する値を組み替える。
            // 変数は"セルB2がA4用紙左上隅から、左右余白mm、上下余白mmである時"を基準に考える。
            // 横向き（長辺を左右余白に設定）で設定した場合は設定値を下のように組み替える。
            if (_pageOrientation == PageOrientations.Landscape)
            {
                appliedMargin.Left = margin.Top;    //上余白セルB2上端から65mm 
                appliedMargin.Top = margin.Left;    //左余白セルB2左端から25mm
                appliedMargin.Right = margin.Bottom;   //下余白50mm
                appliedMargin.Bottom = margin.Right;  //右余白35mm
                // Example: Left 25, Top 65 and Header 50 give Left 65, Top 25 and Header 50 + (25
                // − 65) = 10.
                appliedMargin.Header = margin.Header + (margin.Left - margin.Top); // ヘッダーページ上端から27mm
                // Footer likewise adds Right − Bottom: Right 35, Bottom 50 and Footer 20 give 5.
                appliedMargin.Footer = margin.Footer + (margin.Right - margin.Bottom);     // フッターページ下端から35mm
            }

            // 設定した値をApplyする
            this.XlBook.Margin(appliedMargin.Left, appliedMargin.Right, appliedMargin.Top, appliedMargin.Bottom, appliedMargin.Header, appliedMargin.Footer);
        }

        /// <summary>
        /// The one- and three-argument overloads take a marker number; the two-argument
        /// GetStyle(row, column) takes a position, so two ints always mean a position.
        /// </summary>
        public XlsCellAttr GetStyle(int cellKey)
        {
            return GetStyle(cellKey, 0, 0);
        }

        public XlsCellAttr GetStyle(int cellKey, int offsetRow, int offsetCol)
        {
            // 格納変数
            CellAddress address;

            // 取得値
            XlsCellAttr getValue = null;

            // An unknown number is logged to the book's Errors list and yields null.
            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // 行
                int rowIndex = address.Row + offsetRow + _activePageOffsetRow;

                // 列
                int colIndex = address.Column + offsetCol;

                // 値取得
                getValue = GetStyle(rowIndex, colIndex);
            }
            else
            {
                // ブック（所属ブック取得）にエラーを登録する
                string msg = "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + cellKey.ToString();
                this._ownerCollection.Book.Errors.Add(msg);
            }

            return getValue;
        }

        /// <summary>
        /// When the cell has no attribute object, a new XlsCellAttr on the shared workbook is
        /// returned instead of null.
        /// </summary>
        public XlsCellAttr GetStyle(int rowIndex, int colIndex)
        {
            XlsCellAttr attribute = null;

            // 対象セルを取得
            XlsCell cell = this.Cell(rowIndex, colIndex);

            if (cell.Attr != null)
            {
                attribute = cell.Attr;
            }
            else
            {
                attribute = new XlsCellAttr(this._ownerCollection.XlBook);
            }

            return attribute;
        }
        #endregion
        public XlsCell Cell(int rowIndex, int colIndex)
        {
            // 自分をActivateして書式スタイルなどを引く
            Activate();
            return XlBook.Pos(colIndex, rowIndex);
        }

        public XlsCell Cell(int cellKey)
        {
            return this.Cell(cellKey, 0, 0);
        }

        /// <summary>
        /// The cell is taken at the marker position plus the offsets, on the active page; an
        /// unknown number returns null with no error logged.
        /// </summary>
        public XlsCell Cell(int cellKey, int offsetRow, int offsetCol)
        {
            XlsCell cell = null;

            CellAddress address;

            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                cell = Cell(address.Row + offsetRow + _activePageOffsetRow, address.Column + offsetCol);
            }

            return cell;
        }
        #region  画像設定

        // セルのキー指定して画像を設定（1箇所のセル）
        public void SetImage(int cellKey, Image newValue)
        {
            this.SetImage(cellKey, 0, 0, newValue);
        }

        // セルのキー指定して画像を設定（座標オフセット）
        public void SetImage(int cellKey, int offsetRow, int offsetCol, Image newValue)
        {
            // Same addressing, error logging and page-one recording as SetValue, but it places an
            // image fitted to the single cell.
            CellAddress address;

            if (this._cellAddresses.TryGetValue(cellKey, out address))
            {
                // 指定行
                int rowIndex = address.Row + offsetRow + _activePageOffsetRow;

                // 指定列
                int colIndex = address.Column + offsetCol;

                // 値設定
                SetImageByAddress(rowIndex, colIndex, newValue);

                if (this._pageCountOfVertical == 1)
                {
                    // ページ1ならセルアドレス情報に追加
                    // （ページが2ページ以上になると印刷範囲が広がるのでオフセットが必要になる）
                    _cellAddressesOfPage1.Add(new CellAddress(rowIndex, colIndex));
                }

            }
            else
            {
                // ブック（所属ブック取得）にエラーを登録する
                string msg = "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + cellKey.ToString();
                this._ownerCollection.Book.Errors.Add(msg);
            }
        }

        /// <summary>
        /// Places one image over the rectangle between two markers on the active page. Both numbers
        /// must be known; otherwise nothing is drawn and one message naming both numbers is logged.
        /// </summary>
        public void SetRangeImage(int startCellKey, int endCellKey, Image newValue)
        {
            // セル範囲指定で画像を設定
            // （開始位置）
            CellAddress startAddress;
            // （終了位置）
            CellAddress endAddress;

            if (this._cellAddresses.TryGetValue(startCellKey, out startAddress) && this._cellAddresses.TryGetValue(endCellKey, out endAddress))
            {
                // 指定行
                int startRowIndex = startAddress.Row + _activePageOffsetRow;

                // 指定列
                int startColIndex = startAddress.Column;

                // 終了行
                int endRowIndex = endAddress.Row + _activePageOffsetRow;

                // 終了列
                int endColIndex = endAddress.Column;
                SetImageByAddress(startRowIndex, startColIndex, endRowIndex, endColIndex, newValue);

                if (this._pageCountOfVertical == 1)
                {
                    // ページ1ならセルアドレス情報に追加
                    // （ページが2ページ以上になると印刷範囲が広がるのでオフセットが必要になる）
                    _cellAddressesOfPage1.Add(new CellAddress(startRowIndex, startColIndex));
                    // Both corners are recorded, so after AddPage only these two cells are
                    // cleared, not the cells between them.
                    _cellAddressesOfPage1.Add(new CellAddress(endRowIndex, endColIndex));
                }

            }
            else
            {
                // ブック（所属ブック取得）にエラーを登録する
                string msg = "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + startCellKey.ToString();
                msg = msg + "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + endCellKey.ToString();
                this._ownerCollection.Book.Errors.Add(msg);
            }
        }

        /// <summary>
        /// Here the rectangle is given by size: a marker at row 4, column 2 with heightRow 3 and
        /// widthCol 2 covers rows 4–6 and columns 2–3. Only the start corner is recorded for page
        /// one.
        /// </summary>
        public void SetRangeImage(int cellKey, int heightRow, int widthCol, Image newValue)
        {
            // セル範囲指定で画像を設定
            // （開始位置）
            CellAddress startAddress;

            if (this._cellAddresses.TryGetValue(cellKey, out startAddress))
            {
                // 指定行
                int startRowIndex = startAddress.Row + _activePageOffsetRow;

                // 指定列
                int startColIndex = startAddress.Column;

                SetImageByAddress(startRowIndex, startColIndex, startRowIndex + heightRow - 1, startColIndex + widthCol - 1, newValue);

                if (this._pageCountOfVertical == 1)
                {
                    // ページ1ならセルアドレス情報に追加
                    // （ページが2ページ以上になると印刷範囲が広がるのでオフセットが必要になる）
                    _cellAddressesOfPage1.Add(new CellAddress(startRowIndex, startColIndex));
                }

            }
            else
            {
                // ブック（所属ブック取得）にエラーを登録する
                string msg = "[" + this._text + "] 登録されていないセルKeyが指定されました。セルKey=" + cellKey.ToString();
                this._ownerCollection.Book.Errors.Add(msg);
            }
        }

        // 定位置画像設定　（1箇所のセル）
        public void SetImageByAddress(int rowIndex, int colIndex, Image imageFile)
        {
            // A single cell is treated as a one-by-one range.
            this.SetImageByAddress(rowIndex, colIndex, rowIndex, colIndex, imageFile);
        }

        // 定位置画像設定　（複数のセル）
        public void SetImageByAddress(int startRowIndex, int startColIndex, int endRowIndex, int endColIndex, Image imageFile)
        {
            // シートのアクティベート
            this.Activate();

            // 画像を表示するセルの幅（ディスプレイ解像度96dpi換算ピクセル数）
            double maxWidth = 0.0f;

            // 画像を表示するセルの高さ（ポイント換算）
            double maxHeight = 0.0f;

            // The area is summed from the widths of the chosen columns, read on row 0, and the
            // heights of the chosen rows; both sums are then converted by the constants below.
            for (int i = startColIndex; i <= endColIndex; i++)
            {
                // 1ポイント=0.0968pixel　という計算式で計算しているので12point = 1.161620pixel
                maxWidth = maxWidth + this.XlBook.Pos(i, 0).ColWidth;
            }

            for (int i = startRowIndex; i <= endRowIndex; i++)
            {
                maxHeight = maxHeight + this.XlBook.Pos(0, i).RowHeight;
            }

            // 0.75で割って行の高さをポイント換算
            maxHeight = maxHeight / 0.75;

            // ディスプレイ解像度96dpiに換算
            maxWidth = maxWidth / 0.0968;

            // 画像がセル範囲に収まるように縮尺を計算する
            double scalingValue = System.Math.Min(maxWidth / imageFile.Width, maxHeight / imageFile.Height);

            // 中央に表示出来るように座標を調整する。
            double imageWidth = imageFile.Width * scalingValue;
            // The image is scaled by the smaller ratio, so it fits both ways and keeps its aspect,
            // then centred. Example: area 200 by 100 and image 400 by 100 give ratios 0.5 and 1,
            // scale 0.5, drawn 200 by 50 at offsets 0 and 25.
            double imageHeight = imageFile.Height * scalingValue;
            double xOffset = (maxWidth - imageWidth) / 2;
            double yOffset = (maxHeight - imageHeight) / 2;

            //画像を挿入
            SetImageByAddress(startRowIndex, startColIndex, endRowIndex, endColIndex, imageFile, xOffset, yOffset, imageWidth, imageHeight);

        }

        // 定位置画像設定　（1箇所のセル、画像オフセット）
        public void SetImageByAddress(int rowIndex, int colIndex, Image imageFile, double startX, double startY, double scalingValue)
        {
            // 画像のサイズをScalingValueだけ大きくする
            double imageWidth = imageFile.Width * scalingValue;
            // Unlike the fitted overload, the size is the image size times scalingValue, and
            // startX and startY are passed through as offsets with no centring.
            double imageHeight = imageFile.Height * scalingValue;

            //画像を挿入
            this.SetImageByAddress(rowIndex, colIndex, rowIndex, colIndex, imageFile, startX, startY, imageWidth, imageHeight);
        }

        // 定位置画像設定　（複数のセル、画像オフセット）
        public void SetImageByAddress(int startRowIndex, int startColIndex, int endRowIndex, int endColIndex, Image imageFile, double xOffset, double yOffset, double imageWidth, double imageHeight)
        {
            // シートのアクティベート
            this.Activate();

            // 保存先のフォルダを取得する。
            string tmpFilePath = Path.GetTempFileName();
            // GetTempFileName creates an empty file. The bitmap is saved beside it under the same
            // base name with a .bmp extension, and both files are deleted once AddImage has
            // returned.
            string saveFileName = Path.Combine(Path.GetDirectoryName(tmpFilePath), Path.GetFileNameWithoutExtension(tmpFilePath)) + ".bmp";

            //一時ファイル作成
            imageFile.Save(saveFileName);

            // 引数を以下に設定することで画像をセル枠に合せて縮小、拡大して配置できる。(ExcelCreator)

            // 行インデックスは0始まりなのでそのまま
            this.XlBook.Pos(startColIndex, startRowIndex, endColIndex, endRowIndex).Drawing.AddImage(saveFileName, xOffset, yOffset, 0, 0, imageWidth, imageHeight);

            //一時ファイルを削除
            if (File.Exists(tmpFilePath))
            {
                File.Delete(tmpFilePath);
            }
            if (File.Exists(saveFileName))
            {
                File.Delete(saveFileName);
            }
        }
        #endregion
        #region 罫線

        /// <summary>
        /// Applies one border side, or all four, to a single cell. Top is applied only when
        /// rowIndex is within the used area's last row index, and Left only when colIndex is within
        /// its last column index; Bottom and Right are always applied.
        /// </summary>
        public void SetLineStyle(int rowIndex,
                                    int colIndex,
                                    Borders border,
                                    BorderStyles line,
                                    Color color)
        {

            // シートのアクティベートはExBookでは無くなったが 見送り
            this.Activate();

            // The used area is read on every call, so the limits match the sheet as it is now.
            int maxRowCnt = this.XlBook.MaxArea(xlMaxEndPoint.xarMaxPoint).Height;
            int maxColCnt = this.XlBook.MaxArea(xlMaxEndPoint.xarMaxPoint).Width;

            // 上端格子線処理で上端にTrueを設定すると、下端にもTrueが設定される。下端は必要ないので下端格子線を設定しない

            switch (border)
            {
                case Borders.Bottom:
                    this.XlBook.Pos(colIndex, rowIndex).Attr.LineBottom(GetBorderStyle(line), color);
                    break;

                case Borders.Top:
                    if (maxRowCnt >= rowIndex)
                    {
                        this.XlBook.Pos(colIndex, rowIndex).Attr.LineTop(GetBorderStyle(line), color);
                    }
                    break;
                case Borders.Right:
                    this.XlBook.Pos(colIndex, rowIndex).Attr.LineRight(GetBorderStyle(line), color);
                    break;

                case Borders.Left:
                    if (maxColCnt >= colIndex)
                    {
                        this.XlBook.Pos(colIndex, rowIndex).Attr.LineLeft(GetBorderStyle(line), color);
                    }
                    break;

                // All makes four recursive calls, and each reads the used area again.
                case Borders.All:
                    this.SetLineStyle(rowIndex, colIndex, Borders.Top, line, color);
                    this.SetLineStyle(rowIndex, colIndex, Borders.Bottom, line, color);
                    this.SetLineStyle(rowIndex, colIndex, Borders.Left, line, color);
                    this.SetLineStyle(rowIndex, colIndex, Borders.Right, line, color);
                    break;

                default:
                    break;
            }
        }
        // ExcelCreator罫線定数を取得
        // 罫線を引くメソッドをExBook独自にしちゃならない。（ExcelCreatorをバージョンアップしたらここを修正すれば良いようにする。）
        public xlBorderStyle GetBorderStyle(BorderStyles line)
        {
            // Any value not listed in the switch, including an integer cast to the enum, falls
            // back to xlLineNone.
            xlBorderStyle borderStyle = xlBorderStyle.xlLineNone;

            switch (line)
            {
                case BorderStyles.DashDot:
                    borderStyle = xlBorderStyle.xlLineDashDot;
                    break;

                case BorderStyles.DashDotDot:
                    borderStyle = xlBorderStyle.xlLineDashDotDot;
                    break;

                case BorderStyles.Dashed:
                    borderStyle = xlBorderStyle.xlLineDashed;
                    break;

                case BorderStyles.Dotted:
                    borderStyle = xlBorderStyle.xlLineDotted;
                    break;

                case BorderStyles.Double:
                    borderStyle = xlBorderStyle.xlLineDouble;
                    break;

                case BorderStyles.Hair:
                    borderStyle = xlBorderStyle.xlLineHair;
                    break;

                case BorderStyles.Medium:
                    borderStyle = xlBorderStyle.xlLineMedium;
                    break;

                case BorderStyles.MediumDashDot:
                    borderStyle = xlBorderStyle.xlLineMediumDashDot;
                    break;

                case BorderStyles.MediumDashDotDot:
                    borderStyle = xlBorderStyle.xlLineMediumDashDotDot;
                    break;

                case BorderStyles.MediumDashed:
                    borderStyle = xlBorderStyle.xlLineMediumDashed;
                    break;

                case BorderStyles.None:
                    borderStyle = xlBorderStyle.xlLineNone;
                    break;

                case BorderStyles.SlantDashDot:
                    borderStyle = xlBorderStyle.xlLineSlantDashDot;
                    break;

                case BorderStyles.Thick:
                    borderStyle = xlBorderStyle.xlLineThick;
                    break;

                case BorderStyles.Thin:
                    borderStyle = xlBorderStyle.xlLineThin;
                    break;
            }

            return borderStyle;
        }
        #endregion
        #endregion

        #region アクセサ追加
        public ExSheetCollection OwnerCollection
        {
            get { return this._ownerCollection; }
        }

        public ExBook Book
        {
            get { return this._ownerCollection.Book; }
        }

        /// <summary>
        /// Every sheet returns the same workbook object from its owner collection, which is why
        /// each cell method activates its sheet first.
        /// </summary>
        public XlsxCreator XlBook
        {
            get { return this._ownerCollection.XlBook; }
        }
        #endregion

        #region 追加
        // セルアドレス
        protected Dictionary<int, CellAddress> CellAddresses
        {
            // These protected accessors let Import read another ExSheet's maps directly.
            get { return this._cellAddresses; }
        }

        protected List<CellAddress> CellAddressesOfPage1
        {
            get { return this._cellAddressesOfPage1; }
        }
        #endregion

    }
}
