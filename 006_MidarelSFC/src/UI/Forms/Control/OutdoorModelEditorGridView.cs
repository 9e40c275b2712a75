/*
 * Shows an outdoor model's capacity entries in an Infragistics grid and keeps the grid in step
 * with the model's `Capacity` list. Entries whose `IsCapacityModel` is true are left out of the
 * grid. `SetValue` builds an array of `OutdoorCapacityViewModel` from `OutdoorModel.Capacity`.
 * `Add`, `Remove` and `Copy` first change `OutdoorModel.Capacity`, then replace the grid's
 * `DataSource` with a new array, so a grid row index is also a position in `SourceItems`.
 * `Grid_BeforeCellUpdate` checks each cell edit before it is committed and carries renames into
 * the combined-model columns of the other rows. Each bulk change runs between `BeginUpdate` and
 * `EndUpdate`, which stops the grid repainting until the change is done.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

using VALRIVIA.Framework.Collections;
using VALRIVIA.Framework.UI.Forms.Control;

using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 室外機編集時のグリッド
    /// </summary>
    public class OutdoorModelEditorGridView : AbstractGridView
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// 室外能力グリッド
        /// </summary>
        private BasicGrid OutdoorCapacityGrid;

        /// <summary>
        /// 室外能力ビューモデルのバインディングソース
        /// </summary>
        private System.Windows.Forms.BindingSource OutdoorCapacityViewModelBindingSource;

        /// <summary>
        /// 編集中の室外機モデルを取得します。
        /// </summary>
        public OutdoorModel OutdoorModel { get; private set; }

        /// <summary>
        /// グリッドのデータソースを現在のバインディングの型を元にした型の配列で取得します。
        /// </summary>
        private new OutdoorCapacityViewModel[] SourceItems
        {
            // Reads the grid's data source back as an array. Until `SetValue` runs, `DataSource`
            // is still the designer's `BindingSource`, not an array, so the cast gives null and an
            // empty array is returned instead.
            get { return this.Grid.DataSource as OutdoorCapacityViewModel[] ?? new OutdoorCapacityViewModel[0]; }
        }

        /// <summary>
        /// パフォーマンスグリッドを取得します。
        /// </summary>
        public override BasicGrid Grid
        {
            // Base-class operations that go through `Grid` act on the grid created in
            // `InitializeComponent`.
            get { return this.OutdoorCapacityGrid; }
        }

        /// <summary>
        /// 指定したカスタムメッセージ管理クラスを使用し「OutdoorModelEditorGridView」のクラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="message">カスタムメッセージ管理クラス</param>
        /// <param name="model">パフォーマンスモデルエンティティ</param>
        public OutdoorModelEditorGridView(MessageManager message, OutdoorModel model)
        {
            // This must run first: it creates `OutdoorCapacityGrid`, which the `Grid` property
            // returns in the checks below.
            this.InitializeComponent();

            base.Initialize(message, null);
            // Every handler and operation here reads and changes this model's `Capacity` list
            // directly, so edits in the grid change the passed model in place.
            this.OutdoorModel = model;

            if (this.Grid == null)
            {
                // Without a grid, no handlers are attached and the control does nothing on edits.
                return;
            }

            // イベントを構築する
            this.Grid.BeforeCellUpdate += this.Grid_BeforeCellUpdate;
            // The grid raises `InitializeRow` for rows it creates from a new data source, so the
            // `IsEditable` state is applied again after every `Add`, `Remove` and `Copy`.
            this.Grid.InitializeRow += this.Grid_InitializeRow;
            this.Grid.KeyDown += this.Grid_KeyDownForRowMove;

            // 2分割行ラベルの値なしラベルを作成する
            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// グリッド個別のセル値の更新前処理。
        /// </summary>
        /// <param name="sender">送信によるイベントのソース</param>
        /// <param name="e">BeforeCellUpdateEventArgs イベントの引数</param>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            // Validation failures are reported by throwing `ApplicationException` after setting
            // `e.Cancel`. The catch below shows the message, and the cancelled flag still rejects
            // the edit because the handler then returns normally.
            try
            {
                // 新しい値を文字列型にキャストする
                var newValue = e.NewValue?.ToString();

                // 元の値を文字列型にキャストする
                var oldValue = e.Cell.Value?.ToString();

                // 対象列のキー名でメソッドを切り替えする
                switch (e.Cell.Column.Key)
                {
                    // No列
                    case "No":

                        // No列の値を獲得する
                        int.TryParse(newValue, out int newNo);

                        // 指定したNoをもつ室外能力モデルは単一能力モデルか
                        if (new OutdoorCapacity { No = newNo }.CapacityType != ModelCapacityType.User ||

                            // 指定したNoをもつ室外能力モデルは存在するか
                            this.OutdoorModel.Capacity.Any(x => x.No == newNo))
                        {
                            // イベント変更をキャンセルする
                            e.Cancel = true;
                        }

                        // A No is accepted only if a capacity with that No has type `User` and no
                        // existing capacity already uses it. Text that does not parse is checked
                        // as No 0.
                        break;

                    // Name列
                    case "Name":

                        // 新しいNameは入力済みか && 指定したNameをもつ室外能力モデルは存在するか =新しいNameは存在するか
                        if (newValue.IsNotEmpty() && this.OutdoorModel.Capacity.Any(x => x.Name.IsKeyword(newValue)))
                        {
                            // イベント変更をキャンセルする
                            e.Cancel = true;

                            // 使用済みメッセージを表示する
                            throw new ApplicationException(this.GetMessage(MessageID.E00000001));
                        }

                        // 元のNameは存在するか && 元のNameを混在対象に持つ室外能力モデルは存在するか（削除禁止チェック）
                        if (oldValue.IsNotEmpty() && this.OutdoorModel.Capacity.Any(x => x.CombinedModel.Contains(oldValue)))
                        {
                            // OK以外のとき
                            if (DialogResult.OK != this.ShowConfirmMessage(MessageID.C00000008, MessageBoxIcon.Question, oldValue))
                            {
                                // イベント変更をキャンセルする
                                e.Cancel = true;

                                // 処理を中断する
                                return;
                            }
                        }

                        // 新しいNameに変更する
                        this.ChangeNewCombinedModelName(oldValue, newValue);

                        // The rename has now been passed to every displayed row's
                        // `UpdateNewCombinedModel`, before the grid commits the new Name. If the
                        // user declines the confirmation, the code returns above and this step is
                        // skipped. An empty new Name skips the duplicate check, so clearing a name
                        // is allowed, though it still asks for confirmation when another row
                        // references the old name.
                        break;

                    // 混在1列 || 混在2列 || 混在3列 || 混在4列 || 混在5列
                    case "CombinedModel1":
                    // All five combined-model columns follow the same rule.
                    case "CombinedModel2":
                    case "CombinedModel3":
                    case "CombinedModel4":
                    case "CombinedModel5":

                        // 新しいNameは入力済みか && 指定したNameをもつ室外能力モデルは存在しないか
                        if (newValue.IsNotEmpty() && !this.OutdoorModel.Capacity.Any(x => x.Name.IsKeyword(newValue)))
                        {
                            // イベント変更をキャンセルする
                            e.Cancel = true;

                            // メッセージ：該当する{0}がありません。
                            throw new ApplicationException(this.GetMessage(MessageID.E00000002, newValue));
                        }

                        // An empty value clears the reference without any check. A non-empty value
                        // must match an existing capacity Name through `IsKeyword`; otherwise the
                        // edit is cancelled and `E00000002` is shown with the entered text.
                        break;
                }
            }
            catch (ApplicationException ex)
            {
                // ガイダンスメッセージを表示する
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                // すべてのエラーメッセージを表示する
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// グリッド個別の行初期化イベント。
        /// </summary>
        /// <param name="sender">送信によるイベントのソース</param>
        /// <param name="e">InitializeRowEventArgs イベントの引数</param>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // The row index is used directly as an index into the array. This works because the
            // data source is always a flat array in row order. An out-of-range index or any other
            // error is shown to the user rather than thrown.
            try
            {
                // 対象行に設定するバイディングデータを取得する
                var item = this.SourceItems[e.Row.Index];

                // 行編集可能プロパティを参照してセル編集可能状態を設定する
                e.Row.SetEnabled(item.IsEditable);
            }
            catch (Exception ex)
            {
                // すべてのエラーメッセージを表示する
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// バインディングデータを読み込みます。
        /// </summary>
        public override void SetValue()
        {
            // A fresh array replaces the data source and drops any earlier view models. Capacity
            // models stay in `OutdoorModel.Capacity` but are not shown, so a grid index does not
            // match a `Capacity` index.
            try
            {
                // ビュー更新を中止する
                this.Grid.BeginUpdate();

                // グリッドのデータソースを設定する
                this.OutdoorCapacityGrid.DataSource =
                    this.OutdoorModel.Capacity

                        // 能力モデルは除く
                        .Where(c => c.IsCapacityModel == false)

                        // リスト表示したい型を生成する
                        .Select(c => new OutdoorCapacityViewModel(c))

                        // 配列型に変換する
                        .ToArray();
            }
            finally
            {
                // グリッド表示を再開する
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 新しい行を作成するメソッド
        /// </summary>
        public override void Add()
        {
            try
            {
                // The new capacity is appended to the model first. Then an array one element
                // longer replaces the data source, so the new row is always the last one.
                this.Grid.BeginUpdate();

                // 対象エンティティの新しいインスタンスを作成する
                var capacity = new OutdoorCapacity
                {
                    // 単一能力の空いてる最大のNoを取得する
                    No = this.OutdoorModel.GetFreeCapacityNo(ModelCapacityType.User),

                    // 室外機のシリーズ種類をセットする
                    UnitType = (UnitTypes)this.OutdoorModel.No,
                };

                // グリッドの対象エンティティを追加する
                this.OutdoorModel.Capacity.Add(capacity);

                // グリッドのデータソースを更新する
                this.OutdoorCapacityGrid.DataSource = this.SourceItems.Concat(new[] { new OutdoorCapacityViewModel(capacity) }).ToArray();

                // 最終行にアクティブを移動する
                var lastIndex = this.Grid.Rows.LastOrDefault()?.Index ?? 0;
                // `lastIndex` falls back to 0 only when there are no rows. After an add there is
                // at least the new row, so this activates that row.
                this.Grid.ActiveRow = this.Grid.Rows[lastIndex];
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 選択している行を削除するメソッド
        /// </summary>
        public override void Remove()
        {
            try
            {
                // `source` is captured before anything changes, so `r.Index` of each selected row
                // still points at its view model while the `Where` predicate runs. `ToArray`
                // forces that predicate, which asks for confirmation once per selected row that
                // another row references by name. A declined row is kept; a confirmed name is
                // later stripped from the combined-model columns.
                this.Grid.BeginUpdate();

                // 削除対象項目以外を表示するためのデータソースを取得する
                var source = this.SourceItems;

                // 削除確認メッセージの使用済みの名前リスト
                var usedNames = new System.Collections.Generic.List<string>();

                // 削除前のアクティブ行番号を取得しておく
                var oldActiveIndex = this.Grid.GetSelectedRows(true).FirstOrDefault()?.VisibleIndex ?? 1;

                // 削除対象の行を取得する
                var removeItems = this.Grid.GetSelectedRows(false)

                                      // 選択行を削除対象行に絞り込む
                                      .Where(r =>
                                      {
                                          // 対象の行の室外能力モデルを取り出す
                                          var capacity = source[r.Index];

                                          // 室外能力モデルはnull出ない && 能力モデルに選択行が存在するか
                                          if (capacity != null && this.OutdoorModel.Capacity.Any(x => x.CombinedModel.Contains(capacity.Name)))
                                          {
                                              // OK以外のとき
                                              if(DialogResult.OK != this.ShowConfirmMessage(MessageID.C00000008, MessageBoxIcon.Question, capacity.Name))
                                              {
                                                  // 処理を抜ける
                                                  return false;
                                              }

                                              // 削除確認メッセージの使用済みの名前リストに室外能力モデル名称を追加する
                                              usedNames.Add(capacity.Name);
                                          }

                                          // 削除対象とする
                                          return true;
                                      })

                                      // 選択行を室外能力モデルに変換する
                                      .Select(r => source[r.Index])

                                      // 配列型に変換する
                                      .ToArray();

                // 対象行を回して室外能力モデルを削除する
                removeItems.Iterate(c => this.OutdoorModel.Capacity.Remove(c.GetCapacity()));

                // 名前を削除する
                this.RemoveCombinedModelName(usedNames);

                // 削除対象以外をグリッドのデータソースに設定する
                this.OutdoorCapacityGrid.DataSource = source.Where(s => removeItems.Any(r => r.No == s.No) == false).ToArray();

                // 1つ前の行にアクティブ行を移動する
                var newActiveIndex = Math.Min(oldActiveIndex - 1, this.Grid.Rows.Count - 1);
                // The new source drops rows by matching No, not by reference. Example: the first
                // selected row has `VisibleIndex` 3, and 4 rows remain after removing one;
                // `newActiveIndex` = min(2, 3) = 2. If that index was 0, the result is -1, and the
                // first remaining row, or null when none remain, becomes active. With no selection
                // the default of 1 gives 0.
                this.Grid.ActiveRow = newActiveIndex >= 0 ? this.Grid.Rows[newActiveIndex] : this.Grid.Rows.FirstOrDefault();
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// コピー作成を行います。
        /// </summary>
        /// <param name="count">コピー作成数</param>
        public override void Copy(int count)
        {
            try
            {
                // Example: with 4 rows (last index 3) and a count of 2, two clones are appended at
                // indexes 4 and 5, and row 4, the first copy, becomes active. Every copy clones
                // the same active row, yet the names differ because `GetIncrementName` skips names
                // already in `Capacity`.
                this.Grid.BeginUpdate();

                // 選択行が一つも無い時は処理を抜ける（コピー不可）
                if (this.Grid.GetSelectedRows(false).IsEmpty())
                {
                    // Returning inside the `try` still runs the `finally`, so `EndUpdate` always
                    // balances the `BeginUpdate` above.
                    return;
                }

                // 最終行の行番号を記憶しておく
                var oldLastRowIndex = this.Grid.Rows.LastOrDefault()?.Index ?? -1;

                // 基準のアクティブ行を記憶しておく
                var baseItem = this.SourceItems[this.Grid.ActiveRow.Index];

                // 指定した回数分複製する
                for (int i = 0; i < count; i++)
                {
                    // 基準となる行を複製する
                    this.Copy(baseItem);
                }

                // 前回データの次の行にアクティブを移動する
                this.Grid.ActiveRow = this.Grid.Rows[1 + oldLastRowIndex];
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 基準行を複製してグリッドに追加を行います。
        /// </summary>
        /// <param name="baseItem">基準行</param>
        private void Copy(OutdoorCapacityViewModel baseItem)
        {
            // The clone is given a free `User` No and a name not yet in `Capacity` before its
            // capacity is added to the model. This way the duplicate rules that
            // `Grid_BeforeCellUpdate` enforces also hold for copied rows. Each call rebuilds the
            // data source array, so n copies build n arrays.
            var capacity = baseItem.Clone();

            // 単一能力の空いてる最大のNoを取得する
            capacity.No = this.OutdoorModel.GetFreeCapacityNo(ModelCapacityType.User);

            // 名前をインクリメントする
            capacity.Name = this.GetIncrementName(capacity.Name);

            // グリッドの対象エンティティを追加する
            this.OutdoorModel.Capacity.Add(capacity.GetCapacity());

            // グリッドのデータソースを更新する
            this.OutdoorCapacityGrid.DataSource = this.SourceItems.Concat(new[] { capacity }).ToArray();
        }

        /// <summary>
        /// 旧名もつ室外能力モデルから新名をもつ室外能力モデルに変更します。
        /// </summary>
        /// <param name="oldName">旧室外能力モデル名</param>
        /// <param name="newName">新室外能力モデル名</param>
        private void ChangeNewCombinedModelName(string oldName, string newName)
        {
            // 旧名が未記入のとき
            if (string.IsNullOrEmpty(oldName))
            {
                // 処理を抜ける
                return;
            }

            // Only view models currently in the grid are updated. Capacity models left out by
            // `SetValue` keep the old name in their combined-model values.
            try
            {
                this.Grid.BeginUpdate();

                // 室外能力モデル名が旧名のものを新名に置き換える
                this.SourceItems.Iterate(s => s.UpdateNewCombinedModel(oldName, newName));
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 削除確認された名称を列挙した混在モデルを室外能力モデル名リストを受け取り、行編集時に名称を削除していきます。
        /// </summary>
        /// <param name="deleteNames">削除確認された室外能力モデル名リスト</param>
        private void RemoveCombinedModelName(IReadOnlyList<string> deleteNames)
        {
            // 削除名リストは設定されているか
            if (deleteNames.IsEmpty())
            {
                // 処理を抜ける
                return;
            }

            // 削除名を削除する
            this.SourceItems.Iterate(s => s.RemoveCombinedModel(deleteNames));
        }

        /// <summary>
        /// 指定した型でインクリメントを行った名前を取得します。
        /// </summary>
        /// <param name="name">元の名前</param>
        private string GetIncrementName(string name)
        {
            // 名前をインクリメントする
            var str = StringUtils.IncrementString(name);

            // 対象室外機コンビネーション名は存在する間
            while (this.OutdoorModel.Capacity.Any(x => x.Name.IsKeyword(str)))
            {
                // 能力名をひとつインクリメントする
                str = StringUtils.IncrementString(str);
            }

            // 対象室外機コンビネーション名を返す
            return str;
        }

        /// <summary>
        /// 使用されているリソースを破棄します。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を、破棄しない場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            // `components` owns the `BindingSource` created in `InitializeComponent`, so disposing
            // the container disposes it too.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            // The base `Control.Dispose` also disposes child controls, which includes
            // `OutdoorCapacityGrid`.
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。  
        /// このメソッドの内容をコード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("OutdoorCapacityViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("HorsePower");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel1");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel2");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel3");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel4");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel5");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Heater1");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Heater2");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Heater3");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TccLinkDecisionType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsEditable");
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("combined models", 1788610282);
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            this.OutdoorCapacityGrid = new BasicGrid();
            this.OutdoorCapacityViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // OutdoorCapacityGrid
            // 
            this.OutdoorCapacityGrid.DataSource = this.OutdoorCapacityViewModelBindingSource;
            appearance7.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.OutdoorCapacityGrid.DisplayLayout.Appearance = appearance7;
            appearance13.TextHAlignAsString = "Right";
            ultraGridColumn9.CellAppearance = appearance13;
            ultraGridColumn9.Format = "####0";
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 0;
            ultraGridColumn9.MaskInput = "nnnnn";
            ultraGridColumn9.MaxValue = 99999;
            ultraGridColumn9.MinValue = 0;
            ultraGridColumn9.PromptChar = ' ';
            ultraGridColumn9.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn9.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn9.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn9.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn9.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegative;
            ultraGridColumn9.Width = 50;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 1;
            ultraGridColumn10.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn10.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn10.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn10.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn10.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn10.Width = 120;
            appearance15.TextHAlignAsString = "Right";
            ultraGridColumn11.CellAppearance = appearance15;
            ultraGridColumn11.Format = "#####0.00";
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 2;
            ultraGridColumn11.Hidden = true;
            ultraGridColumn11.MaskInput = "nnnnnn.nn";
            ultraGridColumn11.MaxValue = 999999.99D;
            ultraGridColumn11.MinValue = 0D;
            ultraGridColumn11.PromptChar = ' ';
            ultraGridColumn11.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn11.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn11.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn11.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn11.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ultraGridColumn11.Width = 100;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 3;
            ultraGridColumn12.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn12.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn12.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn12.RowLayoutColumnInfo.ParentGroupKey = "combined models";
            ultraGridColumn12.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn12.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn12.Width = 100;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 4;
            ultraGridColumn13.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn13.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn13.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn13.RowLayoutColumnInfo.ParentGroupKey = "combined models";
            ultraGridColumn13.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn13.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn13.Width = 100;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 5;
            ultraGridColumn14.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn14.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn14.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn14.RowLayoutColumnInfo.ParentGroupKey = "combined models";
            ultraGridColumn14.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn14.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn14.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn14.Width = 100;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 6;
            ultraGridColumn15.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn15.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn15.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn15.RowLayoutColumnInfo.ParentGroupKey = "combined models";
            ultraGridColumn15.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn15.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn15.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn15.Width = 100;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 7;
            ultraGridColumn16.RowLayoutColumnInfo.OriginX = 8;
            ultraGridColumn16.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn16.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn16.RowLayoutColumnInfo.ParentGroupKey = "combined models";
            ultraGridColumn16.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn16.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn16.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn16.Width = 100;
            appearance12.TextHAlignAsString = "Right";
            ultraGridColumn1.CellAppearance = appearance12;
            ultraGridColumn1.Format = "###0.000";
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 8;
            ultraGridColumn1.MaskInput = "{double:7.3}";
            ultraGridColumn1.MaxLength = 7;
            ultraGridColumn1.MaxValue = 9999.999D;
            ultraGridColumn1.MinValue = 0D;
            ultraGridColumn1.PromptChar = ' ';
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 14;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn1.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ultraGridColumn1.Width = 90;
            appearance14.TextHAlignAsString = "Right";
            ultraGridColumn2.CellAppearance = appearance14;
            ultraGridColumn2.Format = "###0.000";
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 9;
            ultraGridColumn2.MaskInput = "{double:7.3}";
            ultraGridColumn2.MaxLength = 7;
            ultraGridColumn2.MaxValue = 9999.999D;
            ultraGridColumn2.MinValue = 0D;
            ultraGridColumn2.PromptChar = ' ';
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 16;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn2.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ultraGridColumn2.Width = 90;
            appearance16.TextHAlignAsString = "Right";
            ultraGridColumn3.CellAppearance = appearance16;
            ultraGridColumn3.Format = "###0.000";
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 10;
            ultraGridColumn3.MaskInput = "{double:7.3}";
            ultraGridColumn3.MaxLength = 7;
            ultraGridColumn3.MaxValue = 9999.999D;
            ultraGridColumn3.MinValue = 0D;
            ultraGridColumn3.PromptChar = ' ';
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 18;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn3.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ultraGridColumn3.Width = 90;
            ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 11;
            ultraGridColumn4.RowLayoutColumnInfo.OriginX = 20;
            ultraGridColumn4.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn4.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn4.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 12;
            ultraGridColumn5.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5});
            ultraGridGroup1.Key = "combined models";
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 4;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 10;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 4;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.OutdoorCapacityGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.OutdoorCapacityGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.OutdoorCapacityGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.OutdoorCapacityGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Cut)
                        | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste));
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.OutdoorCapacityGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.Horizontal;
            this.OutdoorCapacityGrid.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.HeaderIcons;
            this.OutdoorCapacityGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.OutdoorCapacityGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.OutdoorCapacityGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance17.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(245)))), ((int)(((byte)(255)))), ((int)(((byte)(245)))));
            this.OutdoorCapacityGrid.DisplayLayout.Override.RowAlternateAppearance = appearance17;
            this.OutdoorCapacityGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.OutdoorCapacityGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.VisibleIndex;
            this.OutdoorCapacityGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.OutdoorCapacityGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.OutdoorCapacityGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.OutdoorCapacityGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.OutdoorCapacityGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.OutdoorCapacityGrid.DisplayLayout.UseFixedHeaders = true;
            this.OutdoorCapacityGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.OutdoorCapacityGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OutdoorCapacityGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.OutdoorCapacityGrid.Location = new System.Drawing.Point(0, 0);
            this.OutdoorCapacityGrid.Name = "OutdoorCapacityGrid";
            this.OutdoorCapacityGrid.SheetKey = null;
            this.OutdoorCapacityGrid.Size = new System.Drawing.Size(844, 243);
            this.OutdoorCapacityGrid.TabIndex = 0;
            this.OutdoorCapacityGrid.Text = "outdoor";
            this.OutdoorCapacityGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.OutdoorCapacityGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // OutdoorCapacityViewModelBindingSource
            // 
            this.OutdoorCapacityViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.OutdoorCapacityViewModel);
            // 
            // OutdoorModelEditorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.OutdoorCapacityGrid);
            this.Name = "OutdoorModelEditorGridView";
            this.Size = new System.Drawing.Size(844, 243);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
