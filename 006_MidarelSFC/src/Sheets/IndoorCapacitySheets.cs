/*
 * Binds an editable grid sheet to an indoor model's list of capacity entries, with each row's Tag
 * holding that row's IndoorCapacity and each column position given by the Columns enum. SetValue
 * rebuilds every row from the model through SetData, while Add, Remove and Copy change the model
 * list and the sheet rows together. Cell edits pass through two handlers: ValueChanging can veto a
 * number or name before it is stored, and ValueChanged writes the accepted cell value back into
 * the row's entity. Unit-type checkbox columns map to UnitTypes flags, and ChangeUnitTypeEnabled
 * turns those cells on or off per row from the flags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GrapeCity.Win.ElTabelleSheet;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC.Sheets
{
    /// <summary>
    /// 室内能力クラスが表示されているシートです。
    /// </summary>
    public class IndoorCapacitySheets : AbstractCapacitySheets
    {
        /// <summary>
        /// 含まれている列の定義
        /// </summary>
        private enum Columns
        {
            /// <summary>
            /// Each member's value is a sheet column index, so the order here is the column layout.
            /// ExecuteUnitTypeCells walks UnitType_Mini through UnitType_SMMS7, and the
            /// combined-model code walks CombinedModel1 through CombinedModel4, so both groups must
            /// stay contiguous.
            /// </summary>
            No = 0,
            Name,
            UnitType_Mini,
            UnitType_SMMS,
            UnitType_SHRM,
            UnitType_DISDI,
            UnitType_SMMSI,
            UnitType_Other,
            UnitType_SHRMI,
            UnitType_SMMSE,
            UnitType_SHRME,
            UnitType_MiniSMMSE,
            UnitType_SMMS7,
            OutdoorNo,
            CombinedModel1,
            CombinedModel2,
            CombinedModel3,
            CombinedModel4,
            HorsePower,
            PowerConsumption
        }

        /// <summary>
        /// <see cref="IndoorCapacitySheets"/> クラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="sheet">対をなすシート</param>
        /// <param name="message">メッセージマネージャー</param>
        /// <param name="model">インドアモデル</param>
        public IndoorCapacitySheets(
            ModelSheet sheet,
            MessageManager message,
            IndoorModel model)
            : base(sheet, message)
        {
            this.IndoorModel = model;

            // ValueChanging runs before a cell takes a new value and may cancel it. ValueChanged
            // then copies the stored value into the row's IndoorCapacity.
            this.BaseSheet.ValueChanging += this.BaseSheet_ValueChanging;
            this.BaseSheet.ValueChanged += this.BaseSheet_ValueChanged;
        }

        /// <summary>
        /// 室内モデルを取得します。
        /// </summary>
        public IndoorModel IndoorModel { get; private set; }

        /// <summary>
        /// セルの値を変更する前に、更新を拒否したり、ほかの更新を行います。
        /// </summary>
        /// <param name="sender">イベントのソース</param>
        /// <param name="e">イベントデータ</param>
        private void BaseSheet_ValueChanging(object sender, ValueChangingEventArgs e)
        {
            try
            {
                // Rows whose Tag is not an IndoorCapacity are skipped, including a row while
                // SetData fills it with Tag set to null.
                if (!(this.BaseSheet.Rows[e.Position.Row].Tag is IndoorCapacity)) return;

                Columns column = (Columns)e.Position.Column;
                switch (column)
                {
                    case Columns.No:
                        {
                            int newNo = -1;
                            // int.TryParse sets newNo to 0 when parsing fails, so the -1 start
                            // value never survives.
                            int.TryParse(e.Value?.ToString(), out newNo);

                            // A throwaway entity is built only to read the CapacityType that the
                            // number implies. The edit is silently cancelled unless that type is
                            // User and no entry already uses the number, which includes the row's
                            // own current number.
                            if ((new IndoorCapacity { No = newNo }).CapacityType != ModelCapacityType.User
                                || this.IndoorModel.Capacity.Any(x => x.No == newNo))
                            {
                                e.Cancel = true;
                            }
                        }
                        break;
                    case Columns.Name:
                        // The comparison is case-insensitive and also covers the row's own entity,
                        // so retyping "abc" as "ABC" on the same row is rejected as a duplicate.
                        if (e.Value != null
                            && this.IndoorModel.Capacity.Any(x => x.Name.Equals(e.Value.ToString(), StringComparison.OrdinalIgnoreCase)))
                        {
                            e.Cancel = true;
                            // Throwing after setting Cancel sends the E2206 message to the
                            // ApplicationException handler below, which shows it to the user.
                            throw new ApplicationException(this.Message.GetMessage(MessageID.E2206));
                        }
                        break;
                }
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// セルの値を変更した後発生する
        /// </summary>
        /// <param name="sender">イベントのソース</param>
        /// <param name="e">イベントデータ</param>
        private void BaseSheet_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            try
            {
                if (!(this.BaseSheet.Rows[e.Position.Row].Tag is IndoorCapacity)) return;

                IndoorCapacity capacity = (IndoorCapacity)this.BaseSheet.Rows[e.Position.Row].Tag;
                // The value is read back from the sheet after the change, not taken from the event
                // arguments.
                object value = this.BaseSheet.GetValue(e.Position);

                Columns column = (Columns)e.Position.Column;
                switch (column)
                {
                    case Columns.No:
                        capacity.No = Convert.ToInt32(value);
                        break;
                    case Columns.Name:
                        capacity.Name = this.BaseSheet.GetText(e.Position);
                        break;
                    case Columns.UnitType_Mini:
                    case Columns.UnitType_SMMS:
                    case Columns.UnitType_SHRM:
                    case Columns.UnitType_DISDI:
                    case Columns.UnitType_SMMSI:
                    case Columns.UnitType_Other:
                    case Columns.UnitType_SHRMI:
                    case Columns.UnitType_SMMSE:
                    case Columns.UnitType_SHRME:
                    case Columns.UnitType_MiniSMMSE:
                    case Columns.UnitType_SMMS7:
                        {
                            Columns unittype_column = (Columns)e.Position.Column; 
                            UnitTypes type = this.GetUnitType(unittype_column);

                            // For DI_SDI or Other, the AND keeps only that type's bits, and the
                            // XOR below then flips them. Checking DI_SDI while SMMS is set gives
                            // nothing after the AND and only DI_SDI after the XOR, so these two
                            // types replace every other type. Unchecking DI_SDI leaves none.
                            if (type == UnitTypes.DI_SDI || type == UnitTypes.Other)
                            {
                                capacity.UnitType &= type;
                            }

                            // For every other type, the XOR just toggles that one type and leaves
                            // the rest as they are.
                            capacity.UnitType ^= type;

                            // The cell enabling is recomputed after each toggle, so choosing
                            // DI_SDI or Other locks the other checkboxes in the same row.
                            this.ChangeUnitTypeEnabled(e.Position.Row, capacity.UnitType);
                        }
                        break;
                    case Columns.OutdoorNo:
                        capacity.OutdoorNo = Convert.ToInt32(value);
                        break;
                    case Columns.CombinedModel1:
                    case Columns.CombinedModel2:
                    case Columns.CombinedModel3:
                    case Columns.CombinedModel4:
                        // The whole list is rebuilt from all four cells whenever any one of them
                        // changes, and empty cells are skipped. Cells "A", "", "B", "" become [A,
                        // B], so a later SetData shows them in the first two cells.
                        capacity.CombinedModel.Clear();

                        for (int i = (int)Columns.CombinedModel1; i <= (int)Columns.CombinedModel4; i++)
                        {
                            string modelNumber = this.BaseSheet.GetText(i, e.Position.Row);

                            if (string.IsNullOrEmpty(modelNumber)) continue;

                            capacity.CombinedModel.Add(modelNumber);
                        }
                        break;
                    case Columns.HorsePower:
                        capacity.HorsePower = Convert.ToDouble(value);
                        break;
                    case Columns.PowerConsumption:
                        capacity.PowerConsumption = Convert.ToDouble(value);
                        break;
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// シートの設定を行います。
        /// </summary>
        public override void SetValue()
        {
            try
            {
                this.BaseSheet.BeginUpdate();
                // Setting MaxRows to 0 drops every row, and one row per model entry is then
                // appended in list order.
                this.BaseSheet.MaxRows = 0;

                this.IndoorModel.Capacity.Iterate(item =>
                {
                    this.BaseSheet.MaxRows++;

                    int row = this.BaseSheet.MaxRows - 1;

                    this.SetData(row, item);
                });

                this.BaseSheet.AutofitRowHeight();
                // The sheet is protected after filling, which keeps the per-row and per-cell
                // Enabled settings in force.
                this.BaseSheet.Protect = true;
                BaseSheet.SetSheetShortCut();

                this.SetFilter();
            }
            finally
            {
                // EndUpdate sits in finally, so the sheet resumes updating even if filling throws.
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// データを一行追加します。
        /// </summary>
        public override void Add()
        {
            try
            {
                this.BaseSheet.BeginUpdate();
                // The sheet row is added before the entity, and the new entity is appended to the
                // model at the same list position.
                this.BaseSheet.MaxRows++;

                IndoorCapacity indoor = new IndoorCapacity();

                this.IndoorModel.Capacity.Add(indoor);

                int rowIndex = this.BaseSheet.MaxRows - 1;

                Row row = this.BaseSheet.Rows[rowIndex];

                // The number is drawn from the free User range, so a new row is always a user
                // entry that the handlers and SetData treat as editable.
                indoor.No = this.IndoorModel.GetFreeCapacityNo(ModelCapacityType.User);

                this.SetCellValue(Columns.No, rowIndex, indoor.No);

                // Tag is set only after the number is written, so the ValueChanged handler ignores
                // that write.
                row.Tag = indoor;

                this.BaseSheet.AutofitRowHeight(rowIndex);

                // The cursor moves to the first column of the new row.
                this.BaseSheet.ActivePosition = new Position(0, this.BaseSheet.MaxRows - 1);
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 選択されている行を削除します。
        /// </summary>
        public override void Remove()
        {
            try
            {
                this.BaseSheet.BeginUpdate();

                Row[] rows = this.BaseSheet.GetSelectedRowItems(false);

                // Returning here still runs the finally block, so EndUpdate is always paired with
                // BeginUpdate.
                if (rows.IsEmpty()) return;

                foreach (Row row in rows)
                {
                    // Each selected row is cast straight to IndoorCapacity, so every selected row
                    // must carry one as its Tag.
                    IndoorCapacity indoor = (IndoorCapacity)row.Tag;

                    this.IndoorModel.Capacity.Remove(indoor);
                    // The row is removed by its current Index, read at that moment, so earlier
                    // removals in the loop do not leave a stale position.
                    this.BaseSheet.RemoveRow(row.Index, 1, false);
                }
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 選択されている行をコピーします。
        /// </summary>
        /// <param name="count">生成数</param>
        public override void Copy(int count)
        {
            try
            {
                this.BaseSheet.BeginUpdate();

                Row[] rows = this.BaseSheet.GetSelectedRowItems(true);

                if (rows.IsEmpty()) return;

                // The row count is taken before copying so the new rows can be selected
                // afterwards. With 5 rows and count 2, rows 6 and 7 are added and the range "6:7"
                // selects them, since the range string counts rows from 1.
                int no = this.BaseSheet.MaxRows;

                for (int i = 0; i < count; i++)
                {
                    // Each pass copies the active row, so all count new rows come from that one
                    // row. The selection is only checked for being empty.
                    this.Copy();
                }

                this.BaseSheet.UIReSelection(new Range((no + 1) + ":" + this.BaseSheet.MaxRows));
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 行にデータを設定します。
        /// </summary>
        /// <param name="row">行インデックス</param>
        /// <param name="indoor">室内能力クラス</param>
        private void SetData(int row, IndoorCapacity indoor)
        {
            // The sheet grows if the target row lies past the end, so callers may pass any row
            // index.
            if (this.BaseSheet.MaxRows - 1 < row) this.BaseSheet.MaxRows = row + 1;

            Row rowObject = this.BaseSheet.Rows[row];

            // Tag is cleared while cells are written so that any value events raised by these
            // writes return early in both handlers, and it is restored at the end.
            rowObject.Tag = null;

            this.SetCellValue(Columns.No, row, indoor.No);
            this.SetCellValue(Columns.Name, row, indoor.Name);
            this.SetCellValue(Columns.OutdoorNo, row, indoor.OutdoorNo);
            this.SetCellValue(Columns.HorsePower, row, indoor.HorsePower);
            this.SetCellValue(Columns.PowerConsumption, row, indoor.PowerConsumption);

            this.ExecuteUnitTypeCells(column => 
            {
                this.SetCellValue(column, row, EnumExtensions.HasFlag(indoor.UnitType, this.GetUnitType(column)));
            });

            // There are always four combined-model cells. Entries beyond the list's length are
            // written as empty strings, so old values do not remain.
            for (int i = 0; i <= 3; i++)
            {
                if (i < indoor.CombinedModel.Count)
                {
                    this.SetCellValue(Columns.CombinedModel1 + i, row, indoor.CombinedModel[i]);
                }
                else
                {
                    this.SetCellValue(Columns.CombinedModel1 + i, row, string.Empty);
                }
            }

            // Standard and general entries become read-only rows, and only user entries get
            // per-cell unit-type enabling. ChangeUnitTypeEnabled turns the whole row back on, so
            // calling it for the other kinds would undo this.
            rowObject.Enabled = !indoor.IsStandardModel && !indoor.IsGeneralModel;

            if (indoor.IsUserModel)
            {
                this.ChangeUnitTypeEnabled(row, indoor.UnitType);
            }

            rowObject.Tag = indoor;
        }

        /// <summary>
        /// セルに値を設定します。
        /// </summary>
        /// <param name="column">列</param>
        /// <param name="row">行</param>
        /// <param name="value">値</param>
        private void SetCellValue(Columns column, int row, object value)
        {
            this.BaseSheet.SetValue((int)column, row, value);
        }

        /// <summary>
        /// コピーを行います。
        /// </summary>
        private void Copy()
        {
            this.BaseSheet.MaxRows++;

            int rowIndex = this.BaseSheet.MaxRows - 1;

            // The clone comes from the active row's entity. The sheet copy below duplicates the
            // cell contents, and the new row has no Tag yet, so those writes are ignored by the
            // handlers.
            IndoorCapacity indoor = ((IndoorCapacity)this.BaseSheet.Rows[this.BaseSheet.ActivePosition.Row].Tag).Clone();

            Range source = new Range(0, this.BaseSheet.ActivePosition.Row,
                                                 this.BaseSheet.Columns.Count - 1,
                                                 this.BaseSheet.ActivePosition.Row);

            Position distinct = new Position(0, rowIndex);

            this.BaseSheet.Copy(source, distinct, DataTransferMode.CopyMode);

            // The cloned number and name are replaced with a free user number and a name not yet
            // in the model. The name is chosen before the clone joins the list, so it is not
            // compared with itself.
            indoor.No = this.IndoorModel.GetFreeCapacityNo(ModelCapacityType.User);
            indoor.Name = this.GetIncrementName(indoor.Name);

            this.IndoorModel.Capacity.Add(indoor);

            this.SetCellValue(Columns.No, rowIndex, indoor.No);
            this.SetCellValue(Columns.Name, rowIndex, indoor.Name);

            this.BaseSheet.Rows[rowIndex].Tag = indoor;

            this.BaseSheet.AutofitRowHeight(rowIndex);
        }

        /// <summary>
        /// 列からユニット種類を取得します。
        /// </summary>
        /// <param name="column">列インデックス</param>
        /// <returns>ユニット種類</returns>
        private UnitTypes GetUnitType(Columns column)
        {
            switch (column)
            {
                case Columns.UnitType_Mini:
                    return UnitTypes.MiniSMMS;
                case Columns.UnitType_SMMS:
                    return UnitTypes.SMMS;
                case Columns.UnitType_SHRM:
                    return UnitTypes.SHRM;
                case Columns.UnitType_DISDI:
                    return UnitTypes.DI_SDI;
                case Columns.UnitType_SMMSI:
                    return UnitTypes.SMMSI;
                case Columns.UnitType_Other:
                    return UnitTypes.Other;
                case Columns.UnitType_SHRMI:
                    return UnitTypes.SHRMI;
                case Columns.UnitType_SMMSE:
                    return UnitTypes.SMMSE;
                case Columns.UnitType_SHRME:
                    return UnitTypes.SHRME;
                case Columns.UnitType_MiniSMMSE:
                    return UnitTypes.MiniSMMSE;
                case Columns.UnitType_SMMS7:
                    return UnitTypes.SMMS7;
                default:
                    // Columns outside the unit-type group map to None.
                    return UnitTypes.None;
            }
        }

        /// <summary>
        /// ユニット種類のセルを実行します。
        /// </summary>
        /// <param name="action">実行アクション</param>
        private void ExecuteUnitTypeCells(Action<Columns> action)
        {
            for (Columns column = Columns.UnitType_Mini; column <= Columns.UnitType_SMMS7; column++)
            {
                action(column);
            }
        }

        /// <summary>
        /// 指定された行のユニット種類のセルの有効設定を変更します。
        /// </summary>
        /// <param name="rowIndex">行番号</param>
        /// <param name="types">ユニット種類</param>
        private void ChangeUnitTypeEnabled(int rowIndex, UnitTypes types)
        {
            try
            {
                this.BaseSheet.BeginUpdate();

                // The row is re-enabled first, and individual cells are then disabled depending on
                // the flags.
                this.BaseSheet.Rows[rowIndex].Enabled = true;

                // With DI_SDI set, only the DI/SDI checkbox stays editable, and power consumption
                // is locked and forced to 0.
                if (EnumExtensions.HasFlag(types, UnitTypes.DI_SDI))
                {
                    this.ExecuteUnitTypeCells(c => 
                    {
                        this.BaseSheet[(int)c, rowIndex].Enabled = c == Columns.UnitType_DISDI;
                    });
                    this.BaseSheet[(int)Columns.PowerConsumption, rowIndex].Enabled = false;
                    this.BaseSheet[(int)Columns.PowerConsumption, rowIndex].Value = 0;
                }
                else if (EnumExtensions.HasFlag(types, UnitTypes.Other))
                {
                    // With Other set, only the Other checkbox stays editable.
                    this.ExecuteUnitTypeCells(c => 
                    {
                        this.BaseSheet[(int)c, rowIndex].Enabled = c == Columns.UnitType_Other;
                    });
                }
                else if (types != UnitTypes.None)
                {
                    // With any regular type set, only the DI/SDI and Other checkboxes are locked,
                    // matching the exclusive rule in the change handler.
                    this.BaseSheet[(int)Columns.UnitType_DISDI, rowIndex].Enabled = false;
                    this.BaseSheet[(int)Columns.UnitType_Other, rowIndex].Enabled = false;
                }
            }
            finally
            {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// 名前を重複しないよう増分します。
        /// </summary>
        /// <param name="name">名前</param>
        /// <returns>増分された名前</returns>
        private string GetIncrementName(string name)
        {
            string newName = StringUtils.IncrementString(name);

            // The name is incremented again for as long as it matches any existing name, ignoring
            // case, so the result is unique under the same rule that ValueChanging enforces for
            // names.
            while (this.IndoorModel.Capacity.Any(x => x.Name.Equals(newName, StringComparison.OrdinalIgnoreCase)))
            {
                newName = StringUtils.IncrementString(newName);
            }

            return newName;
        }
    }
}
