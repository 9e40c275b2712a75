/*
 * Shows the project's history entries in a grid bound to
 * Parameter.ProjectEntity.HistoryCollection, and maps each grid row back to its entry through the
 * row's ListIndex. As each row is set up, it fills a computed system-and-model name and hides
 * entries that should not be shown. A double-click raises the cell double-click event with the
 * entry's file path, and the Delete key raises DeleteKeyDown. SetValue binds the data, sorts it
 * and selects the first row. Remove, RemoveAll and GetHistoryMenuItems then act on that bound
 * collection, so Initialize must supply the parameter first.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Midarel.SFC.Entity;
using Midarel.SFC.Manager;
using Midarel.SFC.Extensions;
using VALRIVIA.Framework.UI.Forms.Control;
using System.Collections.Generic;
using System.IO;
using VALRIVIA.Framework.Util;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 履歴保管グリッドビュー
    /// </summary>
    public partial class HistoryGridView : AbstractGridView
    {
        #region フィールド
        private SystemModelDefaultManager _systemDefaultManager = null;
        private CountrySettingManager _countrySettingManager = null;
        #endregion
        #region プロパティ
        /// <summary>
        /// ベース画面情報
        /// </summary>
        public override BasicGrid Grid => HistoryGrid;

        /// <summary>
        /// Created on first use and then kept for the control's lifetime, so every row
        /// initialization reuses one manager instead of building a new one per row.
        /// </summary>
        private SystemModelDefaultManager SystemDefaultManager => this._systemDefaultManager ?? (this._systemDefaultManager = new SystemModelDefaultManager());

        private CountrySettingManager CountrySettingManager => this._countrySettingManager ?? (this._countrySettingManager = new CountrySettingManager());
        #endregion

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public HistoryGridView()
        {
            InitializeComponent();

            // Handlers are attached after InitializeComponent because Grid returns HistoryGrid,
            // which only exists once the designer code has run.
            Grid.InitializeRow += Grid_InitializeRow;
            Grid.KeyDown += new KeyEventHandler(this.Grid_KeyDown);
            Grid.DoubleClickCell += new DoubleClickCellEventHandler(this.Grid_DoubleClickCell);
        }

        public event EventHandler DeleteKeyDown;

        /// <summary>
        /// Deleteキーが押された際のイベント発火
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnDeleteKeyDown(EventArgs e)
        {
            var handler = DeleteKeyDown;
            handler?.Invoke(this, e);
        }
        #region イベント
        void Grid_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            try
            {
                var cellRowListIndex = e.Cell.Row.ListIndex;
                // ListIndex is the position in the bound collection, not the visible position, so
                // the lookup still finds the right entry after sorting or when rows are hidden.
                var cellValue= Parameter.ProjectEntity.HistoryCollection[cellRowListIndex];
                // A missing file is reported as an application message, and no double-click event
                // is raised for it.
                if (!System.IO.File.Exists(cellValue.FilePath))
                    throw new ApplicationException(GetMessage(MessageID.存在しない入出力シート指定_MSG));

                OnCellDoubleClick(new SelectRowDataEventArgs(cellValue.FilePath));
            }
            catch (ApplicationException ex) { this.ShowApplicationException(ex); }
            catch (Exception ex) { this.ShowException(ex); }
        }

        void Grid_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // The event fires only when a row is selected; this control deletes nothing itself
                // here, so deletion is left to the subscriber, for example through Remove.
                if (e.KeyCode == Keys.Delete && HasSelectedRow)
                    this.OnDeleteKeyDown(new EventArgs());
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // 子行の場合はスキップ
                if (e.Row.Band != this.Grid.BaseBand) return;

                var v = this.Parameter.ProjectEntity.HistoryCollection[e.Row.ListIndex];
                var model = this.SystemDefaultManager.GetSystemModelDefault(v.SystemType, v.SystemModelNo, false);
                var name = this.CountrySettingManager.GetSystemName(v.SystemType);
                // A row is hidden when its country differs from the current one, or when its model
                // is secret-only and secret mode is off; if no model default is found, model is
                // null and only the country test applies.
                e.Row.Hidden = v.Country != Country.Current || (model?.SecretOnly == true && !this.IsSecretMode);
                // FullSystemName gets its value here for each row, built from a message template
                // with the system name and the model name, which is null when no model was found.
                e.Row.Cells["FullSystemName"].Value = this.GetMessage(MessageID.システム機種名, name, model?.ModelName);
            }
            catch (Exception ex) { this.ShowException(ex); }
        }
        #endregion

        #region  初期化
        /// <summary>
        /// 初期化
        /// </summary>
        public void Initialize(Parameter parameter, MessageManager message)
        {
            base.Initialize(message, parameter);
        }
        #endregion

        /// <summary>
        /// 値をセットする
        /// </summary>
        public override void SetValue()
        {
            try
            {
                // 描画停止
                this.Grid.BeginUpdate();

                // グリッドデータソースセット
                this.Grid.SetDataSource(this.Parameter.ProjectEntity.HistoryCollection);

                // ソート
                this.Grid.GetColumn("Updated").SortIndicator = SortIndicator.Descending;  // ソートNo
                // Widths are fitted to the rows visible at this moment, not to every row in the
                // band.
                this.Grid.GetColumns(false).Iterate(c =>
                c.PerformAutoResize(PerformAutoSizeType.VisibleRows));  // 幅を自動調整

                // 先頭行をアクティブ
                this.Grid.ActiveRow = this.Grid.Rows.GetRowAtVisibleIndex(0);
                this.Grid.SetSelectedActiveRow();    // 先頭行を選択状態にする
            }
            finally
            {
                // 描画再開
                this.Grid.EndUpdate();
            }
        }

        #region 削除

        /// <summary>
        /// 削除
        /// </summary>
        /// <remarks>選択した行のみ削除する</remarks>
        public override void Remove()
        {
            try
            {
                // 画面描画停止
                this.Grid.BeginUpdate();
                // ToArray captures the entries before any removal, because removing from the bound
                // collection shifts the ListIndex of the rows that remain.
                this.Grid.GetSelectedRows(false)
                    .Select(r => this.Parameter.ProjectEntity.HistoryCollection[r.ListIndex]).ToArray()
                .Iterate(h => this.Parameter.ProjectEntity.HistoryCollection.Remove(h));
            }
            finally
            {
                // 画面描画再開
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 全て削除
        /// </summary>
        public void RemoveAll()
        {
            try
            {
                this.Grid.BeginUpdate();
                // Clearing first and then selecting every data row makes Remove delete all
                // entries; Remove adds its own BeginUpdate and EndUpdate pair inside this one.
                this.Grid.Selected.Rows.Clear();                     // 選択行をクリアする
                this.Grid.GetDataRows(true).Iterate(r => r.Selected = true);    // グリッド内の行を全て選択する
                this.Remove();                                                  // 選択行を削除する
            }
            finally
            {
                this.Grid.EndUpdate();
            }

        }
        #endregion

        /// <summary>
        /// ファイルメニューの履歴機能用メニューを取得する
        /// </summary>
        /// <param name="maxItems">履歴の表示件数</param>
        /// <returns>履歴</returns>
        public IReadOnlyList<ToolStripMenuItem> GetHistoryMenuItems(int maxItems)
        {
            // Items follow the grid's current row order, which SetValue sorts by Updated
            // descending; with maxItems 3 the captions are "&1 name", "&2 name" and "&3 name", and
            // each item's Tag holds its history entry.
            return
                this.Grid.GetDataRows(true).Take(maxItems)
                    .Select((r, i) =>
                    {
                        var v = this.Parameter.ProjectEntity.HistoryCollection[r.ListIndex];
                        return new ToolStripMenuItem($"&{i + 1} {v.FileName}") { Tag = v };   // メニュー
                    }).ToArray();
        }
    }
}
