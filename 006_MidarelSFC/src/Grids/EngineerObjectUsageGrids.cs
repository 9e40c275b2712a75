/*
 * Shows and edits, on a grid, which object types of a project are in use. SetValue fills the grid
 * with copies of the project's object settings, so edits touch only the copies until Save writes
 * each Use flag back by matching Type. Rows whose type is not available are hidden. Rows whose
 * type is not enabled for the system defaults are disabled and have Use cleared. A type can link
 * to another type through GetEnabledLinkType. The linked row is enabled only while the linking
 * item is in use, and this rule is applied again after loading, after bulk setting and after each
 * cell edit.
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
    /// 使用オブジェクトリストグリッドのクラスです。
    /// </summary>
    public class EngineerObjectUsageGrids : AbstractEngineerGrids
    {
        #region Property

        /// <summary>
        /// オブジェクトのモデルを取得します。
        /// </summary>
        public EngineerFileObjectModel Objects { get; private set; }

        /// <summary>
        /// プロジェクト設定のオブジェクトリストのデータ配列
        /// </summary>
        private EngineerFileObjectItemModel[] SourceItems => BaseGrid?.DataSource as EngineerFileObjectItemModel[];

        /// <summary>
        /// システム設定
        /// </summary>
        private SFC.Entity.SystemModelDefault SystemDefault { get; }

        #endregion Property

        #region Constructor

        /// <summary>
        /// Keeps the project's object model itself, not a copy, because Save writes into it.
        /// </summary>
        public EngineerObjectUsageGrids(BasicGrid grid, MessageManager message, EngineerFileProjectModel project) : base(grid, message)
        {
            this.Objects = project.Objects;
            this.SystemDefault = project.Common.SystemDefault;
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
                // BeginUpdate and EndUpdate sit in try/finally so the grid does not repaint while
                // rows are rebuilt, and EndUpdate still runs if a step throws.
                this.BaseGrid.BeginUpdate();

                this.BaseGrid.SetValueListType<EngineerFileObjectType>("Type");

                // ディープコピーして表示します。
                this.BaseGrid.DataSource = this.Objects.Settings.Select(x => new EngineerFileObjectItemModel()
                {
                    Use = x.Use,
                    Type = x.Type,
                }).ToArray();

                this.BaseGrid.GetDataRows(false).Iterate(r =>
                {
                    var type = r.GetValue("Type", EngineerFileObjectType.None);

                    // Unavailable types are only hidden. They stay in the data source, so Save
                    // still matches and writes them back.
                    r.Hidden = !type.IsAvailable();
                    r.SetEnabled(type.IsEnable(this.SystemDefault));

                    if (!type.IsEnable(this.SystemDefault))
                    {
                        // Clears Use on the displayed row of a type that is not enabled for the
                        // system defaults.
                        r.Cells["Use"].SetValue(false, false);
                    }
                });

                // Runs after the per-row pass, so for linked rows the link rule overrides the
                // enabled state set above.
                this.UpdateEnabledLinkedRow();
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
            // The default is every editable row unchecked. Going through SetAllValue means the
            // link rules and the Edited event also apply.
            this.SetAllValue(false);
        }

        /// <summary>
        /// 使用するに値を設定します。
        /// </summary>
        /// <param name="value">使用</param>
        public void SetAllValue(bool value)
        {
            try
            {
                this.BaseGrid.BeginUpdate();

                // Only items whose type is both available and enabled change, so hidden and
                // disabled rows keep their Use value. The source items are changed directly, not
                // through cells.
                this.SourceItems
                    .Where(m => m.Type.IsAvailable() && m.Type.IsEnable(this.SystemDefault))
                    .Iterate(m => m.Use = value);

                // Linked rows are checked again because the items that link to them may have just
                // changed. For example, setting all to false disables every linked target row and
                // clears its Use.
                this.UpdateEnabledLinkedRow();
            }
            finally
            {
                this.BaseGrid.EndUpdate();
                // OnEdited is in finally, so it fires even when an exception leaves the update
                // partly done.
                this.OnEdited(EventArgs.Empty);
            }
        }

        /// <summary>
        /// 入力チェックを行います。
        /// </summary>
        public override void Validate()
        {
            // なし
        }

        /// <summary>
        /// 入力された情報を保存します。
        /// </summary>
        public override void Save()
        {
            // SourceItems casts DataSource again on each access, so it is read once here.
            var source = this.SourceItems;

            // UIの値を更新して保存します。
            this.Objects.Settings.Iterate(m => 
            {
                // Each model item takes Use from the first displayed copy with the same Type.
                // m.Use is passed as the fallback for when no copy has that Type.
                m.Use = source.FirstOrDefault(s => s.Type == m.Type).GetOrDefault(s => s.Use, m.Use);
            });
        }

        #endregion Method

        #region Event

        /// <summary>
        /// セルの値を変更された時に発生するイベントです。
        /// </summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">セル情報</param>
        protected override void BaseGrid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                this.BaseGrid.BeginUpdate();

                // セルに紐づいている子に値を設定します。
                var item = this.SourceItems[e.Cell.Row.ListIndex];

                // The row's ListIndex is used as an index into the source array bound as
                // DataSource. Only the row linked to the edited item is checked again.
                this.UpdateEnabledLinkedRow(item);
            }
            catch (Exception ex)
            {
                // Errors are shown to the user instead of propagating out of the grid event.
                this.ShowException(ex);
            }
            finally
            {
                this.BaseGrid.EndUpdate();
                this.OnEdited(EventArgs.Empty);
            }
        }

        #endregion Event

        #region Private

        /// <summary>
        /// 紐づくオブジェクトの使用を設定します。
        /// </summary>
        private void UpdateEnabledLinkedRow()
        {
            this.SourceItems
                .Where(x => x.Type.GetEnabledLinkType() != EngineerFileObjectType.None)
                .Iterate(x => this.UpdateEnabledLinkedRow(x));
        }

        /// <summary>
        /// 紐づくオブジェクトの使用を設定します。
        /// </summary>
        /// <param name="current">現在のオブジェクト</param>
        private void UpdateEnabledLinkedRow(EngineerFileObjectItemModel current)
        {
            // Only the first row whose Type equals the link target is updated. Another row with
            // the same target type is not touched.
            this.BaseGrid.GetDataRows(false).FirstOrDefault(r => r.GetValue("Type", EngineerFileObjectType.None) == current.Type.GetEnabledLinkType())
                .ExistAction(r =>
                {
                    // A linked row is enabled only when the current item is in use and the row's
                    // own type is enabled for the system defaults. For example, with current Use
                    // true but a target type that is not enabled, the row stays disabled.
                    r.SetEnabled(current.Use && r.GetValue("Type", EngineerFileObjectType.None).IsEnable(this.SystemDefault));

                    if (r.IsDisabled())
                    {
                        r.Cells["Use"].SetValue(false, false);
                    }
                });
        }

        #endregion Private
    }
}
