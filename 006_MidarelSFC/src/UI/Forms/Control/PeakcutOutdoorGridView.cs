/*
 * Shows the outdoor peak-cut settings as grid rows and applies one combo-box value to the
 * threshold cells the user has selected. Initialize fills the drop-down lists of the four
 * threshold columns from the combo box's item list and sets the header captions. SetValue rebuilds
 * the row array from Settings.OutdoorSettings, adding blank rows where the setting numbers skip
 * values. SourceItems reads that array back from DataSource, so a grid row index is also the index
 * of its view model. Only rows whose model reports IsParent stay visible, and every committed cell
 * update raises OnEdited.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// ピークカット設定（屋外）コンポーネントクラスです。
    /// </summary>
    public partial class PeakcutOutdoorGridView : AbstractGridView
    {
        /// <inheritdoc/>
        public override BasicGrid Grid => this.PeakcutOutdoorGrid;

        /// <summary>
        /// Gridに適用しているソースを取得
        /// </summary>
        private PeakcutOutdoorViewModel[] SourceItems =>
            this.Grid.DataSource as PeakcutOutdoorViewModel[] ?? new PeakcutOutdoorViewModel[0];


        #region コンストラクター

        /// <summary>
        /// <see cref="PeakcutOutdoorGridView"/>クラスのインスタンスを生成します。
        /// </summary>
        public PeakcutOutdoorGridView()
        {
            // Grid returns the designer-created field, so InitializeComponent must run before the
            // null check and before any event is wired.
            this.InitializeComponent();

            if (this.Grid == null)
                return;

            // 行初期化イベント
            this.Grid.InitializeRow += this.Grid_InitializeRow;
            // セル内容更新後イベント
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            // フォーカス外れ
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
            // [設定]ボタン
            this.PeakcutOutdoorSetupActionButton.Click += (_, __) => this.SetupButton_Click();
        }
        #endregion

        #region イベント ハンドラー

        /// <summary>
        /// 行初期化イベントハンドラー
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();
                // A reinitialized row keeps its hidden state. BeginUpdate has already run, and the
                // finally block still balances it with EndUpdate.
                if (e.ReInitialize) return;

                // No
                var line = this.SourceItems.GetIndexItem(e.Row.Index);
                // Rows whose index falls outside SourceItems are hidden, as are rows whose model
                // is not a parent.
                e.Row.Hidden = !(line?.IsParent ?? false);
            }
            catch (Exception ex) { this.ShowException(ex); }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// エディット状態解除後イベントハンドラー
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // Fires after every committed cell change, including the values written by the Setup
            // button, so the owner is told about edits.
            this.OnEdited(new EventArgs());
        }
        #endregion

        #region メソッド

        /// <inheritdoc/>
        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);

            // ドロップリストを初期化
            this.InitializeDropDownList();

            // インターフェースNo名称をヘッダー箇所に設定
            this.InitializeHeaderCapction();
        }

        /// <inheritdoc/>
        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                // Grid更新（Gridの子要素も表示する）
                this.Grid.DataSource = Settings.OutdoorSettings
                    .SelectMany(s =>
                    {
                        // The next No is the first later setting whose No is larger, or 0 if there
                        // is none. For settings numbered 1 and 4, setting 1 gets 4-1-1 = 2 blank
                        // rows. Setting 4 gets 0-4-1 = -5, which WithInLower lifts to 0 so that
                        // Range is never given a negative count. The result is 1, blank, blank, 4,
                        // which relies on OutdoorSettings being in ascending No order.
                        var minNum = Settings.OutdoorSettings.SkipWhile(x => x.No <= s.No).FirstOrDefault().GetOrDefault(x => x.No, 0);
                        return new[] { new PeakcutOutdoorViewModel(s, this.Settings), }
                        .Concat(Enumerable
                            .Range(0, (minNum - s.No - 1).WithInLower(0))
                            .Select(_ => new PeakcutOutdoorViewModel(null, this.Settings))
                        );
                    })
                    .ToArray();
            });

        }

        /// <summary>
        /// 設定ボタンクリック時イベント
        /// </summary>
        private void SetupButton_Click()
        {
            // A null or non-int SelectedValue makes the cast throw; the exception is caught and
            // shown, and no cell changes.
            try
            {
                // 選択された値で保存対象を更新
                this.UpdateDemandAlarmSetting((int)this.PeakcutOutdoorComboBox.SelectedValue);
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        /// <summary>
        /// ドロップリスト初期化
        /// </summary>
        private void InitializeDropDownList()
        {
            // Unless the combo box's DataSource is a List<ResourceItem>, no value lists are built
            // and the threshold columns keep none.
            var listSource = this.PeakcutOutdoorComboBox.DataSource as List<ResourceItem>;
            if (listSource is null) return;

            void SetThresholdValueList(string key)
            {
                // 閾値（ドロップリスト）
                var column = this.Grid.GetColumn(key);
                // Each item stores its Value and displays its Content. Every column gets its own
                // ValueList built from the same items.
                var valueListItems = listSource.Select(x => new ValueListItem(x.Value, $"{x.Content}")).ToArray();
                var valueList = new ValueList();
                valueList.ValueListItems.AddRange(valueListItems);
                column.ValueList = valueList;
            }

            SetThresholdValueList("Threshold1");
            SetThresholdValueList("Threshold2");
            SetThresholdValueList("Threshold3");
            SetThresholdValueList("Threshold4");

            this.Grid.SetAllValueListHeight();

            // 20文字分を表示幅として確保
            this.PeakcutOutdoorComboBox.SetWidthInnerMaxText(20);
        }

        /// <summary>
        /// インタフェースＮｏ名称を画面上部テキストボックスに表示
        /// </summary>
        private void InitializeHeaderCapction()
        {
            this.SetInterfaceHeaderCaption("InterfaceNo");

            // No列上部にラベル追加
            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// デマンド警報設定を更新します。
        /// </summary>
        /// <param name="newValue">オン/オフ値</param>
        private void UpdateDemandAlarmSetting(int newValue)
        {
            this.TryBeginUpdate(() =>
            {
                // 変更値をモデルに反映する
                this.Grid.GetSelectedCells()
                    .Where(c => !c.IsDisabled())
                    .Iterate(c =>
                    {
                        // The value goes to the model by column key and to the cell itself.
                        // Disabled cells, such as the four information columns, are skipped, which
                        // leaves only the threshold columns that the designer marks NoEdit.
                        this.SourceItems[c.Row.Index].SetPropertyValue(c.Column.Key, newValue);
                        c.Value = newValue;
                    });
            });
        }
        #endregion
    }
}
