/*
 * Shows one editable name for each object setting of a project. SetValue fills a row for each
 * entry in Objects.Settings, with the object type in column 0, its name text in column 1 and the
 * item model in the row tag. SetDefault, Validate and Save then work on column 1 by row index and
 * read the tags, so SetValue has to run first. Rows whose type is not available for the cached
 * registered country are hidden, but they are still reset, validated and saved.
 */
namespace Midarel.SFC.Sheets {
    using System;
    using System.Linq;
    using System.Windows.Forms;
    using GrapeCity.Win.ElTabelleSheet;
    using VALRIVIA.Framework.UI.Forms.Control;
    using Midarel.SFC.Models;
    using Midarel.SFC.UI.Forms.Control;
    using Midarel.SFC.Manager;
    using Midarel.SFC.Extensions;

    /// <summary>
    /// 技コン出力設定オブジェクト名称シート
    /// </summary>
    public class EngineerObjectNameSheets : AbstractEngineerSheets {

        /// <summary>
        /// オブジェクト名称データ 取得
        /// </summary>
        public EngineerFileObjectModel Objects { get; private set; }

        public EngineerObjectNameSheets(ModelSheet sheet, MessageManager message, EngineerFileProjectModel project)
            : base(sheet, message) {

            // Keeps the project's object model; the items stored in row tags are its Settings
            // entries, so Save updates them directly.
            this.Objects = project.Objects;
        }

        /// <summary>
        /// 値設定処理
        /// </summary>
        public override void SetValue() {

            try {
                BaseSheet.BeginUpdate();

                // Clearing to zero rows makes every call a full rebuild. The loop then grows the
                // grid by one row per setting, so row i holds the i-th setting.
                this.BaseSheet.MaxRows = 0;

                // オブジェクト名称一覧の行処理
                this.Objects.Settings.Iterate(item => {
                    this.BaseSheet.MaxRows++;
                    var row = this.BaseSheet.MaxRows - 1;

                    this.SetData(row, item);
                });

                // 行の高さを自動調整する
                this.BaseSheet.AutofitRowHeight();

                // ショートカット設定
                this.BaseSheet.SetSheetShortCut();

            } finally {
                BaseSheet.EndUpdate();
            }
        }

        #region イベント定義
        /// <summary>
        /// セット済みのデフォルト値を変更します(オーバーライド)。
        /// </summary>
        public override void SetDefault() {
            // Nothing is changed unless the user confirms with OK.
            if (!this.ConfirmSetDefault()) {
                return;
            }

            try {
                this.BaseSheet.BeginUpdate();

                Enumerable.Range(0, this.BaseSheet.MaxRows).Iterate(i => {
                    var item = this.GetRowTag<EngineerFileObjectItemModel>(i);
                    // Column 1 gets the message text keyed by the type's DefaultID, which replaces
                    // any edits; the row's tag must be set or item is null here.
                    this.BaseSheet.SetText(1, i, this.Message.GetMessage(item.Type.DefaultID()));
                });
            } finally {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// シートが持つ値の妥当性を評価し、異常があれば例外を発行します(オーバーライド)。
        /// </summary>
        public override void Validate() {
            Enumerable.Range(0, this.BaseSheet.MaxRows).Iterate(i => {
                // Cells without a text editor are skipped. The first forbidden character throws
                // and ends the loop, so later rows are not checked.
                if (this.BaseSheet.GetEditor<GrapeCity.Win.ElTabelleSheet.Editors.TextEditor>(1, i) == null) {
                    return;
                }

                var text = this.BaseSheet.GetText(1, i);
                this.ValidateExclusionChar(text);
            });
        }

        /// <summary>
        /// 保存データの格納を行います。
        /// </summary>
        public override void Save() {
            Enumerable.Range(0, this.BaseSheet.MaxRows).Iterate(i => {
                // No check is made here, so forbidden characters reach the model unless Validate
                // has been run.
                this.GetRowTag<EngineerFileObjectItemModel>(i).Text = this.BaseSheet.GetText(1, i);
            });
        }

        #endregion

        /// <summary>
        /// 列定義
        /// </summary>
        private enum Columns {
            Object = 0,
            /// <summary>
            /// Value 1 matches the literal column index used in SetDefault, Validate and Save.
            /// </summary>
            Name = 1
        }

        /// <summary>
        /// 見積出力設定オブジェクト名称値設定処理
        /// </summary>
        /// <param name="row">行番号</param>
        /// <param name="item">見積出力設定オブジェクト名称ディレクトリモデル</param>
        private void SetData(int row, EngineerFileObjectItemModel item) {
            if (this.BaseSheet.MaxRows - 1 < row) {
                this.BaseSheet.MaxRows = row + 1;
            }

            this.SetCellValue(Columns.Object, row, item.Type);
            this.SetCellValue(Columns.Name, row, item.Text);

            this.BaseSheet.Rows[row].Tag = item;
            // Hiding keeps the row and its tag in place, so indices still line up with the
            // settings list.
            this.BaseSheet.Rows[row].Hidden = !item.Type.IsAvailable(CurrentCountry);
        }

        /// <summary>
        /// セルに値を設定します。
        /// </summary>
        /// <param name="column">列番号</param>
        /// <param name="row">行番号</param>
        /// <param name="value">データ</param>
        private void SetCellValue(Columns column, int row, object value) {
            this.BaseSheet.SetValue((int)column, row, value);
        }
    }
}
