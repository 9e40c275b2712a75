/*
 * Binds the outdoor unit's capacity bands to the grid, one row per band, with each row's Tag
 * holding its OutdoorCapacity. Edits go through two steps: ValueChanging refuses bad numbers,
 * duplicate names and unknown combination names, then ValueChanged writes the accepted cell into
 * the tagged band. Add, Remove and Copy change the band list and the rows together, so row order
 * and list contents must stay in step. Renaming or deleting a band also updates the combination
 * lists of other bands through ChangeNewCombinedModelName or RemoveCombinedModelName. Both of
 * those redraw the changed rows with SetData.
 */
using GrapeCity.Win.ElTabelleSheet;
using VALRIVIA.Framework.Collections;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Midarel.SFC.Sheets
{
    /// <summary>
    /// Columns gives the column index of each field. Its order must match the grid layout, because
    /// cell positions are cast straight to it.
    /// </summary>
    public class OutdoorCapacitySheets : AbstractCapacitySheets
    {
        #region プロパティ

        /// <summary>室外機モデルデータ</summary>
        public OutdoorModel OutdoorModel { get; private set; }

        #endregion プロパティ

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="sheet">容量帯一覧</param>
        /// <param name="message">メッセージマネージャ</param>
        /// <param name="model">室外機モデルデータ</param>
        public OutdoorCapacitySheets(ModelSheet sheet, MessageManager message, OutdoorModel model) : base(sheet, message)
        {
            this.OutdoorModel = model;
            // These handlers are added on top of the base class's CellNotify handler.
            this.BaseSheet.ValueChanging += new ValueChangingEventHandler(BaseSheet_ValueChanging);
            this.BaseSheet.ValueChanged += new ValueChangedEventHandler(BaseSheet_ValueChanged);
        }

        #endregion コンストラクタ

        /// <summary>
        /// 表示列
        /// </summary>
        private enum Columns
        {
            /// <summary>容量帯</summary>
            No,
            /// <summary>名前</summary>
            Name,
            /// <summary>HP</summary>
            HorsePower,
            /// <summary>組合せモデル１</summary>
            CombinedModel1,
            /// <summary>組合せモデル2</summary>
            CombinedModel2,
            /// <summary>組合せモデル3</summary>
            CombinedModel3,
            /// <summary>組合せモデル4</summary>
            CombinedModel4,
            /// <summary>暖房専用時ヒータ(on)</summary>
            Heater1,
            /// <summary>暖房専用時ヒータ(off)</summary>
            Heater2,
            /// <summary>暖房専用時ヒータ(load)</summary>
            Heater3,
        }

        #region イベント

        /// <summary>
        /// シートの値検証後(確定するまでのイベント)
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_ValueChanging(object sender, ValueChangingEventArgs e)
        {
            try
            {
                // Rows whose Tag is not an OutdoorCapacity are left alone. This covers rows still
                // being filled by SetData or Add.
                if (!(this.BaseSheet.Rows[e.Position.Row].Tag is OutdoorCapacity))
                {
                    return;
                }
                switch ((Columns)e.Position.Column)
                {
                    case Columns.No:
                        // 更新しようとしている容量帯No
                        int newNo = -1;
                        // If the text is not a number, TryParse sets newNo to 0, so the -1 never
                        // survives. The 0 is then judged like any other number.
                        int.TryParse(e.Value?.ToString(), out newNo);
                        // A temporary OutdoorCapacity is built only to learn which band type the
                        // number falls in. Only User numbers may be typed, and only if no band
                        // already uses them.
                        var newType = new OutdoorCapacity()
                        {
                            No = newNo,
                        }.CapacityType;

                        // 更新可能な番号以外、または、重複する容量帯番号がある場合
                        if (newType != ModelCapacityType.User
                            || this.OutdoorModel.Capacity.Any(x => x.No == newNo))
                        {
                            // 値変更キャンセル
                            e.Cancel = true;
                            return;
                        }
                        break;
                    case Columns.Name:
                        // The name check is case-insensitive and runs over all bands, including
                        // the band being edited. Typing "abc" where a band "ABC" exists is
                        // refused. Cancel is set before the throw, so the edit is refused as well
                        // as reported.
                        if (e.Value != null && this.OutdoorModel.Capacity.Any(x => x.Name.Equals(e.Value.ToString(), StringComparison.OrdinalIgnoreCase)))
                        {
                            // 値変更キャンセル
                            e.Cancel = true;

                            //マスターメンテ： 更新確認メッセージを出力
                            //Ⅰ.「容量帯名称(モデル名)が重複しているので更新不可能です。」

                            // ※重複する名称以外は組合せ数量チェック０キャンセルは不可としている為、
                            //   エラーをそのままキャンセル操作に出力
                            throw new ApplicationException(MessageManagerExtensions.GetMessage(this.Message, MessageID.Error0310));
                        }

                        // The confirmation only appears when some band's combination list holds
                        // the old name exactly, with the same case. Choosing anything other than
                        // OK keeps the old name.
                        if (e.OldValue != null && this.OutdoorModel.Capacity.Any(x => x.CombinedModel.Contains(e.OldValue.ToString()))
                            && this.ShowConfirmMessage(MessageID.Information0205, MessageBoxIcon.Question, e.OldValue) != DialogResult.OK)
                        {
                            //マスターメンテ： 更新確認メッセージを出力
                            //Ⅰ.「システムマスタ保存時に組み合わせに含まれる容量帯モデル名 [ XXX ] は削除されます
                            //     容量帯モデルの変更が他の容量帯モデルの組合せとシステムマスタへ影響する場合は保存する前に事前に確認してください」
                            // ※変更だけでは組合せの値は除去されないため表示変更のみ
                            //  値を修正する場合は確定はできず変更されない

                            e.Cancel = true;
                            return;
                        }
                        break;
                    case Columns.CombinedModel1:
                    case Columns.CombinedModel2:
                    case Columns.CombinedModel3:
                    case Columns.CombinedModel4:
                        // A combination cell may only name an existing band, compared
                        // case-insensitively. A null value, meaning a cleared cell, is always
                        // allowed.
                        if (e.Value != null && !this.OutdoorModel.Capacity.Any(x => x.Name.Equals(e.Value.ToString(), StringComparison.OrdinalIgnoreCase)))
                        {
                            //値変更キャンセル
                            e.Cancel = true;

                            //マスターメンテ：入力エラー　ポップアップ表示
                            //  「システムエンジニア情報にて登録されていない容量帯名は使用できません。」

                            // ※登録されていない名前はキャンセル操作不可なため、エラーをそのままキャンセル操作に出力
                            throw new ApplicationException(this.Message.GetMessage(MessageID.Error0309, e.Value));
                        }
                        break;
                }
            }
            catch (ApplicationException ex)
            {
                // Validation errors thrown above show as warnings. Any other failure shows as a
                // stop dialog.
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// シートの変更後の値をモデル情報へと反映する
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            try
            {
                // The value is read back from the grid rather than taken from the event arguments,
                // so what is stored is what the cell now holds.
                if (!(this.BaseSheet.Rows[e.Position.Row].Tag is OutdoorCapacity))
                {
                    return;
                }
                var capacity = (OutdoorCapacity)this.BaseSheet.Rows[e.Position.Row].Tag;
                var value = this.BaseSheet.GetValue(e.Position);
                switch ((Columns)e.Position.Column)
                {
                    case Columns.No:
                        // Convert.ToInt32 returns 0 for a null value, so an emptied number cell
                        // stores 0.
                        capacity.No = Convert.ToInt32(value);
                        break;
                    case Columns.Name:
                        var oldName = capacity.Name;
                        capacity.Name = this.BaseSheet.GetText(e.Position);
                        // This uses the name before and after the change, so other bands that
                        // listed the old name now list the new one.
                        this.ChangeNewCombinedModelName(oldName, capacity.Name);
                        break;
                    case Columns.HorsePower:
                        capacity.HorsePower = Convert.ToDouble(value);
                        break;
                    case Columns.CombinedModel1:
                    case Columns.CombinedModel2:
                    case Columns.CombinedModel3:
                    case Columns.CombinedModel4:
                        // The whole list is rebuilt from the four cells in column order, and empty
                        // cells are skipped. For example, cells "A", "", "B", "" give ["A", "B"].
                        capacity.CombinedModel.Clear();
                        for (int i = (int)Columns.CombinedModel1; i <= (int)Columns.CombinedModel4; i++)
                        {
                            var text = this.BaseSheet.GetText(i, e.Position.Row);
                            if (!string.IsNullOrEmpty(text))
                            {
                                capacity.CombinedModel.Add(text);
                            }
                        }
                        break;
                    case Columns.Heater1:
                        capacity.Heater1 = Convert.ToDouble(value);
                        break;
                    case Columns.Heater2:
                        capacity.Heater2 = Convert.ToDouble(value);
                        break;
                    case Columns.Heater3:
                        capacity.Heater3 = Convert.ToDouble(value);
                        break;
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        #endregion イベント

        #region メソッド

        /// <summary>
        /// 表示データをセットする
        /// </summary>
        public override void SetValue()
        {
            try
            {
                this.BaseSheet.BeginUpdate();
                // Setting MaxRows to 0 empties the grid. Rows are then added one at a time, so the
                // nth band goes to row n-1.
                this.BaseSheet.MaxRows = 0;
                this.OutdoorModel.Capacity.Iterate(item =>
                {
                    ++this.BaseSheet.MaxRows;
                    var row = this.BaseSheet.MaxRows - 1;
                    this.SetData(row, item);
                });
                this.BaseSheet.AutofitRowHeight();
                // The sheet is protected after filling. Editing is then controlled per row by the
                // Enabled flag set in SetData.
                this.BaseSheet.Protect = true;
                this.BaseSheet.SetSheetShortCut();

                // フィルタを有効にする
                this.SetFilter();
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 指定した行へ、新規の容量帯情報を生成してセットする。
        /// </summary>
        public override void Add()
        {
            try
            {
                // 再描画抑止開始
                this.BaseSheet.BeginUpdate();

                // 行を一行増やし、末尾行にリスト取得しロードする
                this.BaseSheet.MaxRows++;
                var newCapacity = new OutdoorCapacity();
                // The band is added to the model before any cell is written, so the list and the
                // new last row stay in step.
                this.OutdoorModel.Capacity.Add(newCapacity);
                var newRow = this.BaseSheet.MaxRows - 1;
                Row row = this.BaseSheet.Rows[newRow];

                // The new band takes the next free User number, so its number is valid under
                // the rule used when editing numbers.
                newCapacity.No = this.OutdoorModel.GetFreeCapacityNo(ModelCapacityType.User);
                // The unit type is the model's No cast to UnitTypes.
                newCapacity.UnitType = (UnitTypes)this.OutdoorModel.No;

                // 容量帯Noだけは生成させるために表示に一時設定する
                this.SetCellValue(Columns.No, newRow, newCapacity.No);
                // The Tag is set after the number cell is written. If that write raises change
                // events, the handlers skip the row because it has no band attached yet.
                row.Tag = newCapacity;

                this.BaseSheet.AutofitRowHeight(newRow);
                // Column 0 of the new last row becomes the active cell.
                this.BaseSheet.ActivePosition = new Position(0, this.BaseSheet.MaxRows - 1);
            }
            finally
            {
                // 再描画抑止終了
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 対象の容量帯を削除する
        /// </summary>
        public override void Remove()
        {
            try
            {
                // 再描画抑止開始
                this.BaseSheet.BeginUpdate();

                // 削除された組み合わせモデル名
                List<string> deleteCombinedNames = new List<string>();

                // 選択行
                var selectedRows = this.BaseSheet.GetSelectedRowItems(true);
                // With no rows selected, nothing is removed and nothing is asked.
                if (selectedRows.IsEmpty())
                {
                    return;
                }
                foreach (var selectRow in selectedRows)
                {
                    var capacity = (OutdoorCapacity)selectRow.Tag;
                    // A confirmation is asked only for bands whose name appears in some band's
                    // combination list, compared exactly.
                    if (capacity != null && this.OutdoorModel.Capacity.Any(x => x.CombinedModel.Contains(capacity.Name)))
                    {
                        //マスターメンテ： 更新確認メッセージを出力
                        //Ⅰ.「システムマスタ保存時に組み合わせに含まれる容量帯モデル名 [ XXX ] は削除されます
                        //     容量帯モデルの変更が他の容量帯モデルの組合せとシステムマスタへ影響する場合は保存する前に事前に確認してください」
                        if (this.ShowConfirmMessage(MessageID.Information0205, MessageBoxIcon.Question, capacity.Name) != DialogResult.OK)
                        {
                            // When the user declines, this band and its row stay, and its name is
                            // not removed from any combination.
                            continue;
                        }

                        // 組み合わせから削除させる
                        deleteCombinedNames.Add(capacity.Name);
                    }
                    // The band and its grid row are removed together, so list order and row order
                    // stay matched.
                    this.OutdoorModel.Capacity.Remove(capacity);
                    this.BaseSheet.RemoveRow(selectRow.Index, 1, false);
                }

                // 組合せの組合せから削除
                this.RemoveCombinedModelName(deleteCombinedNames.ToArray());
            }
            finally
            {
                // 再描画抑止終了
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 選択したセルの列をシートにコピーする。選択したのは最後尾に挿入する。
        /// </summary>
        public override void Copy(int count)
        {
            try
            {
                // 再描画抑止開始
                this.BaseSheet.BeginUpdate();

                // 選択行
                var selectedRows = this.BaseSheet.GetSelectedRowItems(true);
                if (selectedRows.IsEmpty())
                {
                    return;
                }

                // コピー対象がなくならないように保存
                var beforeMaxRows = this.BaseSheet.MaxRows;
                // Each pass appends one copy of the active row, so count 3 adds three rows. The
                // reselect range runs from beforeMaxRows + 1 to the new MaxRows. For example, 5
                // rows and count 2 give "6:7".
                for (int i = 0; i < count; ++i)
                {
                    this.Copy();
                }

                // コピーした行を再選択させる
                this.BaseSheet.UIReSelection(new Range(string.Concat(beforeMaxRows + 1, ":", this.BaseSheet.MaxRows)));
            }
            finally
            {
                // 再描画抑止終了
                this.BaseSheet.EndUpdate();
            }
        }
        #endregion メソッド

        #region プライベートメソッド

        /// <summary>
        /// 表示行に情報を設定
        /// </summary>
        /// <param name="row">シートの行位置</param>
        /// <param name="outdoor">セットするデータ</param>
        private void SetData(int row, OutdoorCapacity outdoor)
        {
            // データ行数
            if (this.BaseSheet.MaxRows - 1 < row)
            {
                // The grid grows if needed so that row exists, which lets SetData fill a row past
                // the current end.
                this.BaseSheet.MaxRows = row + 1;
            }

            Row rowItem = this.BaseSheet.Rows[row];
            // The Tag is cleared while the cells are written so the change handlers ignore this
            // row. It is set back at the end.
            rowItem.Tag = null;

            this.SetCellValue(Columns.No, row, outdoor.No);
            this.SetCellValue(Columns.Name, row, outdoor.Name);
            this.SetCellValue(Columns.HorsePower, row, outdoor.HorsePower);
            this.SetCellValue(Columns.Heater1, row, outdoor.Heater1);
            this.SetCellValue(Columns.Heater2, row, outdoor.Heater2);
            this.SetCellValue(Columns.Heater3, row, outdoor.Heater3);

            // A band with no list gets an empty one in the model itself, not only for display.
            if (outdoor.CombinedModel == null)
            {
                outdoor.CombinedModel = new List<string>();
            }

            for (int i = (int)Columns.CombinedModel1; i <= (int)Columns.CombinedModel4; i++)
            {
                // Entries beyond the list length are shown as empty strings. For example, ["A",
                // "B"] fills columns 3 and 4 and blanks columns 5 and 6.
                if (i - (int)Columns.CombinedModel1 < outdoor.CombinedModel.Count)
                {
                    this.SetCellValue((Columns)i, row, outdoor.CombinedModel[i - (int)Columns.CombinedModel1]);
                }
                else
                {
                    this.SetCellValue((Columns)i, row, string.Empty);
                }
            }

            // Standard and General bands both get a disabled row. Only User bands can be edited.
            rowItem.Enabled = !outdoor.IsStandardModel && !outdoor.IsGeneralModel;

            // The Tag is set back only after every cell is written.
            rowItem.Tag = outdoor;
        }

        /// <summary>
        /// 指定したシートの列の値へ書き込む
        /// </summary>
        /// <param name="column">シートの列位置</param>
        /// <param name="row">シートの行位置</param>
        /// <param name="value">書き込む値</param>
        private void SetCellValue(Columns column, int row, object value)
        {
            this.BaseSheet.SetValue((int)column, row, value);
        }

        /// <summary>
        /// 対象の容量帯をコピーして生成する
        /// </summary>
        private void Copy()
        {
            ++this.BaseSheet.MaxRows;
            var newRow = this.BaseSheet.MaxRows - 1;
            // The source is always the active row, whatever rows are selected. Clone gives a
            // separate band that can be renamed without touching the original.
            var capacity = ((OutdoorCapacity)this.BaseSheet.Rows[this.BaseSheet.ActivePosition.Row].Tag).Clone();

            //範囲指定(シートの選択行から列ヘッダー含み全列)
            Range newRange = new Range(0, this.BaseSheet.ActivePosition.Row, this.BaseSheet.Columns.Count - 1, this.BaseSheet.ActivePosition.Row);
            //貼り付け位置(ユーザ定義コピー行数分最終行から移動した位置)
            Position bottomPosition = new Position(0, newRow);
            //コピー選択行から下の行へ表示をコピーする
            this.BaseSheet.Copy(newRange, bottomPosition, DataTransferMode.ValuesAndFormulas);

            // ※新規コピーの容量No生成、名称は変更するが、組み合わせ値などはそのまま

            // 新規コピーした容量情報をセット
            capacity.No = this.OutdoorModel.GetFreeCapacityNo(ModelCapacityType.User);
            // The copy gets a new free User number and a name no other band uses. Its combination
            // list is copied unchanged.
            capacity.Name = this.GetIncrementName(capacity.Name);
            this.OutdoorModel.Capacity.Add(capacity);

            // The No and Name cells are overwritten because the row copy brought across the
            // source's values.
            this.SetCellValue(Columns.No, newRow, capacity.No);
            this.SetCellValue(Columns.Name, newRow, capacity.Name);
            this.BaseSheet.Rows[newRow].Tag = capacity;
            this.BaseSheet.AutofitRowHeight(newRow);
        }

        /// <summary>
        /// 新規で登録されている組合せモデルの名称を変更後のものへと再設定する。
        /// </summary>
        /// <param name="oldName">変更前の名前</param>
        /// <param name="newName">変更後の名前</param>
        private void ChangeNewCombinedModelName(string oldName, string newName)
        {
            try
            {
                // An empty old name means no band could list it, so nothing is scanned. A band
                // named for the first time after Add is an example.
                if (string.IsNullOrEmpty(oldName))
                {
                    return;
                }
                this.BaseSheet.BeginUpdate();

                // 全ての行を参照
                for (int i = 0; i < this.BaseSheet.MaxRows; i++)
                {
                    var capacity = this.BaseSheet.Rows[i].Tag as OutdoorCapacity;
                    // Rows are chosen by an exact match on the old name, but the replacement below
                    // matches without regard to case.
                    if (capacity == null || !capacity.CombinedModel.Contains(oldName))
                    {
                        continue;
                    }

                    // 同じ名称は新しくする
                    for (int x = 0; x < capacity.CombinedModel.Count; x++)
                    {
                        if (capacity.CombinedModel[x].Equals(oldName, StringComparison.OrdinalIgnoreCase))
                        {
                            capacity.CombinedModel[x] = newName;
                        }
                    }

                    // PCの名称にしてクリアしてセットしなおす
                    capacity.CombinedModel.RemoveAll(x => string.IsNullOrEmpty(x));
                    // Entries that became empty are dropped and the list is rebuilt in order.
                    // Renaming "A" to "" in ["A", "B"] leaves ["B"].
                    var modelNames = capacity.CombinedModel.ToArray();

                    capacity.CombinedModel.Clear();
                    capacity.CombinedModel.AddRange(modelNames);

                    // The row is redrawn so its four combination cells show the updated list.
                    this.SetData(i, capacity);
                }
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 新規で登録されている組合せモデルの名称を削除する。
        /// </summary>
        /// <param name="deleteNames">削除する名前</param>
        private void RemoveCombinedModelName(string[] deleteNames)
        {
            // An empty array, as when every confirmation was declined, leaves every row untouched.
            if (deleteNames.IsEmpty())
            {
                return;
            }
            // 全ての行を参照
            for (int i = 0; i < this.BaseSheet.MaxRows; i++)
            {
                var outdoor = this.BaseSheet.Rows[i].Tag as OutdoorCapacity;
                bool isDeleted = false;

                // 各組み合わせ列位置を参照する
                for (int c = 0; c < outdoor.CombinedModel.Count; ++c)
                {
                    // 削除されるモデルの場合該当列をクリア
                    if (deleteNames.Any(d => d.Equals(outdoor.CombinedModel[c], StringComparison.OrdinalIgnoreCase)))
                    {
                        // Matches are first blanked in place, so the loop indexes stay valid while
                        // scanning.
                        outdoor.CombinedModel[c] = string.Empty;
                        isDeleted = true;
                    }
                }

                // 更新されていないものは以下の処理をしない
                if (!isDeleted)
                {
                    continue;
                }

                // PCの名称にしてクリアしてセットしなおす
                outdoor.CombinedModel.RemoveAll(x => string.IsNullOrEmpty(x));
                // Compacting after blanking moves later names forward. For example, deleting "B"
                // from ["A", "B", "C"] gives ["A", "C"].
                var modelNames = outdoor.CombinedModel.ToArray();

                outdoor.CombinedModel.Clear();
                outdoor.CombinedModel.AddRange(modelNames);

                this.SetData(i, outdoor);
            }
        }

        /// <summary>
        /// 新しい名前を取得する
        /// </summary>
        /// <param name="name">元モデル名</param>
        /// <returns>新しい名前</returns>
        private string GetIncrementName(string name)
        {
            // The name is incremented at least once, so a copy never keeps its source's name.
            string newName = StringUtils.IncrementString(name);

            // 重複しないような新しい名前にする
            while (this.OutdoorModel.Capacity.Any(x => x.Name.Equals(newName, StringComparison.OrdinalIgnoreCase)))
            {
                // Incrementing repeats until no band has the name, compared without regard to
                // case.
                newName = StringUtils.IncrementString(newName);
            }
            return newName;
        }

        #endregion プライベートメソッド
    }
}
