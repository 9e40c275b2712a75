/*
 * Edits the project's other output settings as a single-row grid whose columns are the model's
 * properties. SetValue binds a one-element array holding a copy of the settings, hides columns
 * that do not apply, activates the first visible cell and raises UpdateCaption with that column's
 * message text. Each later cell activation raises UpdateCaption again. SetDefault, Validate and
 * Save all work on the bound copy, and only Save copies it back into the project's model, so
 * SetValue has to run before any of them.
 */
namespace Midarel.SFC.Grids
{
    using Infragistics.Win.UltraWinGrid;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System;
    using System.Linq;
    using Midarel.SFC.Extensions;
    using Midarel.SFC.Models;
    using Midarel.SFC.UI.Forms.Control;

    /// <summary>
    /// その他のグリッドクラスです。
    /// </summary>
    public class EngineerOtherGrids : AbstractEngineerGrids
    {
        #region Property

        /// <summary>
        /// 値のモデルを取得します。
        /// </summary>
        public EngineerFileOtherModel Settings { get; private set; }

        #endregion Property

        #region Constructor

        /// <summary>
        /// The settings model is kept by reference; Save writes the edited copy into this same
        /// object.
        /// </summary>
        public EngineerOtherGrids(BasicGrid grid, MessageManager message, EngineerFileProjectModel project) : base(grid, message)
        {
            this.Settings = project.Other;

            // The handler is attached only when a grid exists, so without a grid no activation
            // captions are raised.
            if (this.BaseGrid != null)
            {
                this.BaseGrid.BeforeCellActivate += this.BaseGrid_BeforeCellActivate;
            }
        }

        #endregion Constructor

        #region Method

        /// <summary>
        /// 値を表示します。
        /// </summary>
        public override void SetValue()
        {
            try
            {
                this.BaseGrid.BeginUpdate();

                this.BaseGrid.SetAllValueListHeight();
                // Columns that offer a fixed set of choices are each given the values of their own
                // enum type.
                this.BaseGrid.SetValueListType<EngineerFileHeaderType>("HeaderPattern");
                this.BaseGrid.SetValueListType<EngineerFileTemperaturePointType>("DecimalPointForSetTemperature");
                this.BaseGrid.SetValueListType<EngineerFileSeparateCharType>("CsvSeparator");

                // ディープコピーして表示します。
                var copyValue = new EngineerFileOtherModel();
                // The grid edits a copy, so the project's model stays unchanged until Save is
                // called.
                copyValue.SetCopy(this.Settings);
                // A one-element array gives the grid exactly one row, which the other methods read
                // back with FirstOrDefault.
                this.BaseGrid.DataSource = new EngineerFileOtherModel[] { copyValue };

                // 表示するかを設定します。
                this.BaseGrid.GetColumns(false).Iterate(c => c.Hidden = !this.IsAvailableColumn(c.Index));

                // アクティブセルのキャプションを変更します。
                this.BaseGrid.ActiveCell = this.BaseGrid.GetRow(0).Cells.OfType<UltraGridCell>().FirstOrDefault(c => !c.Column.Hidden);
                // The caption comes from the column of the active cell chosen above. Column index
                // 0 maps to message 2801 and each later index adds one.
                this.OnUpdateCaption(new UpdateCaptionEventArgs(this.GetColumnCaption(this.BaseGrid.ActiveCell.Column.Index)));
            }
            finally
            {
                this.BaseGrid.EndUpdate();
            }
        }

        /// <summary>
        /// 初期値を設定します。
        /// </summary>
        public override void SetDefault()
        {
            // Confirmation comes first. If the user declines, the bound copy is left as it is and
            // no Edited event fires.
            if (!this.ConfirmSetDefault())
            {
                return;
            }

            try
            {
                this.BaseGrid.BeginUpdate();

                var defaultValue = new EngineerFileOtherModel();
                // Defaults come from a fresh model initialized with the message manager. They are
                // copied into the bound element, so the grid keeps the same data source object.
                defaultValue.Initialize(this.Message);
                ((EngineerFileOtherModel[])this.BaseGrid.DataSource).FirstOrDefault().SetCopy(defaultValue);

                // Raised inside try, so it fires only after the reset has succeeded.
                this.OnEdited(EventArgs.Empty);
            }
            finally
            {
                this.BaseGrid.EndUpdate();
            }
        }

        /// <summary>
        /// 入力チェックを行います。
        /// </summary>
        public override void Validate()
        {
            var model = ((EngineerFileOtherModel[])this.BaseGrid.DataSource).FirstOrDefault();

            // 特殊文字の入力チェック
            this.ValidateExclusionChar(model.NoSupportText);
            // Only NoSupportText, Date and Author are checked for excluded characters.
            this.ValidateExclusionChar(model.Date);
            this.ValidateExclusionChar(model.Author);
        }

        /// <summary>
        /// 入力された情報を保存します。
        /// </summary>
        public override void Save()
        {
            // The single bound element holds whatever the user edited.
            var model = ((EngineerFileOtherModel[])this.BaseGrid.DataSource).FirstOrDefault();

            // Copies the edits into the existing settings object, so the project keeps referring
            // to the same instance.
            this.Settings.SetCopy(model);
        }

        /// <summary>
        /// 表示するかを取得します。
        /// </summary>
        /// <param name="index">カラム番号</param>
        /// <returns></returns>
        private bool IsAvailableColumn(int index)
        {
            // The column index is mapped to ColumnType by position, so the enum order has to match
            // the grid's column order. For example, index 2 is ScheduleCount.
            var column = (ColumnType)index;

            // Any index outside 0 to 9, the range of the ten ColumnType members, is hidden.
            if (!Enum.IsDefined(typeof(ColumnType), column))
            {
                return false;
            }

            // 日本以外は使用しない項目もあるので表示を切り替えます。
            if (VALRIVIA.Framework.Util.Country.IsJapan)
            {
                // In Japan every defined column is shown.
                return true;
            }

            switch (column)
            {
                // Outside Japan these four columns are hidden and the other six stay visible.
                case ColumnType.HeaderPattern:
                case ColumnType.ScheduleCount:
                case ColumnType.CalendarCount:
                case ColumnType.DeviceNumberLength:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// カラムのキャプションを取得します
        /// </summary>
        /// <param name="column">カラム番号</param>
        /// <returns></returns>
        private string GetColumnCaption(int column)
        {
            // The caption text is the message whose ID is derived from the column index.
            return this.Message.GetMessage(this.GetColumnMessageID(column));
        }

        /// <summary>
        /// カラムのメッセージを取得します
        /// </summary>
        /// <param name="column">カラム番号</param>
        /// <returns></returns>
        private MessageID GetColumnMessageID(int column)
        {
            // 対象のメッセージのIDはヘッダフォーマットの「無」から始まるため、開始位置を取得して計算して求めます。
            return (MessageID)(2801 + column);
        }

        #endregion Method

        #region Event

        /// <summary>
        /// アクティブセルが変更された時に発生するイベントです。
        /// </summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">アクティブセル情報</param>
        private void BaseGrid_BeforeCellActivate(object sender, CancelableCellEventArgs e)
        {
            try
            {
                // Raised before the new cell becomes active, so the caption follows the cell being
                // entered. For example, activating column 8 (Date) uses message 2809.
                this.OnUpdateCaption(new UpdateCaptionEventArgs(this.GetColumnCaption(e.Cell.Column.Index)));
            }
            catch (Exception ex)
            {
                // The exception is shown and not rethrown, and e.Cancel is left unset, so the
                // activation still goes ahead.
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// 列のインデックス定義です。
        /// </summary>
        private enum ColumnType
        {
            /// <summary>
            /// ヘッダのパターン
            /// </summary>
            HeaderPattern,

            /// <summary>
            /// 対象外の文字
            /// </summary>
            NoSupportText,

            /// <summary>
            /// スケジュールのデータ数 / CSVの最大要素数(タブ区切り)
            /// </summary>
            ScheduleCount,

            /// <summary>
            /// カレンダのデータ数 / CSVの最大要素数(カンマ区切り)
            /// </summary>
            CalendarCount,

            /// <summary>
            /// ハイリミットローリミットの確認するかどうか
            /// </summary>
            HighLowLimitForAIO,

            /// <summary>
            /// デバイス番号の桁数
            /// </summary>
            DeviceNumberLength,

            /// <summary>
            /// 設定温度で変換する小数点以下の桁数
            /// </summary>
            DecimalPointForSetTemperature,

            /// <summary>
            /// CSVの区切り文字
            /// </summary>
            CsvSeparator,

            /// <summary>
            /// 出力対象日
            /// </summary>
            Date,

            /// <summary>
            /// 作成者
            /// </summary>
            Author
        }

        /// <summary>
        /// キャプションを更新する際の処理で使用するデリゲート
        /// </summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">キャプションを更新する時のイベント情報</param>
        public delegate void UpdateCaptionEventHandler(object sender, UpdateCaptionEventArgs e);

        /// <summary>
        /// キャプションを更新する際の処理
        /// </summary>
        public event UpdateCaptionEventHandler UpdateCaption;

        /// <summary>
        /// キャプションの受け渡しを行います。
        /// </summary>
        /// <param name="e">キャプションを更新する時のイベント情報</param>
        protected virtual void OnUpdateCaption(UpdateCaptionEventArgs e)
        {
            // With no subscribers, ?. skips the call.
            this.UpdateCaption?.Invoke(this, e);
        }

        #endregion Event
    }

    /// <summary>
    /// 値を表示するテキストボックスが変更になったときに発生するイベント情報です。
    /// </summary>
    public class UpdateCaptionEventArgs : EventArgs
    {
        #region Property

        /// <summary>
        /// キャプションを取得します。
        /// </summary>
        public string Caption { get; private set; }

        #endregion Property

        #region Constructor

        public UpdateCaptionEventArgs(string caption)
        {
            this.Caption = caption;
        }

        #endregion Constructor
    }
}
