/*
 * Edits the status name settings of a project, following the same pattern as the object name grid
 * but keying each row by object type and status number. SetValue copies the settings into grid
 * items and hides or disables rows by object type. SetDefault refills texts from the message
 * table, Validate checks them for forbidden characters, and Save writes them back. SetValue must
 * run first, because the other three cast the grid's data source to the array it assigns.
 */
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC.Grids {
    /// <summary>
    /// 技術員設定ファイル作成ソフトのグリッド：[設定]－[ステータス名設定]に対応しています。
    /// </summary>
    public class EngineerObjectStatusGrids : AbstractEngineerGrids {

        /// <summary>
        /// ステータス名を取得します。
        /// </summary>
        public EngineerFileObjectStatusModel Statuses { get; private set; }

        /// <summary>
        /// システムのデフォルトを取得します。
        /// </summary>
        private SystemModelDefault SystemDefault { get; }

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="grid">グリッド</param>
        /// <param name="message">メッセージ</param>
        public EngineerObjectStatusGrids(BasicGrid grid, MessageManager message, EngineerFileProjectModel project) : base(grid, message) {
            Statuses = project.ObjectStatuses;
            SystemDefault = project.Common.SystemDefault;

            // Without a grid, only the models are kept and no arrow-key handling is added.
            if (BaseGrid == null) return;

            BaseGrid.KeyDown += BaseGrid_KeyDownForRowMove;
        }

        /// <summary>
        /// 入力項目を表示します。
        /// </summary>
        public override void SetValue() {
            try {
                BaseGrid.BeginUpdate();

                // The ObjectType column's value list is prepared from the enum before the rows are
                // bound.
                BaseGrid.SetValueListType<EngineerFileObjectStatusType>("ObjectType");

                // The grid edits copies that carry StatusNo, so the rows can be matched back to
                // the settings in Save.
                BaseGrid.DataSource = Statuses.Settings.Select(
                    x => new EngineerFileObjectStatusItemModel { ObjectType = x.ObjectType, StatusNo = x.StatusNo, Text = x.Text }).ToArray();

                BaseGrid.GetDataRows(false).Iterate(r => {
                    var type = r.GetValue("ObjectType", EngineerFileObjectStatusType.None);
                    // Hiding and enabling depend only on the object type, so all statuses of one
                    // type share the same visibility and state.
                    r.Hidden = !type.IsAvailable();
                    r.SetEnabled(type.IsEnable(SystemDefault));
                });
            } finally {
                BaseGrid.EndUpdate();
            }
        }

        /// <summary>
        /// 初期化します。
        /// </summary>
        public override void SetDefault() {
            if (!ConfirmSetDefault()) {
                return;
            }

            try {
                BaseGrid.BeginUpdate();
                ((EngineerFileObjectStatusItemModel[])BaseGrid.DataSource).Iterate(m => {
                    // The default message ID comes from both the object type and the status number
                    // of the row.
                    m.Text = Message.GetMessage(m.ObjectType.DefaultID(m.StatusNo));
                });

                // Edited is raised here as well, so listeners learn that the defaults left data
                // unsaved.
                OnEdited(new System.EventArgs());
            } finally {
                BaseGrid.EndUpdate();
            }
        }

        /// <summary>
        /// 保存時の妥当性チェックを行います。
        /// </summary>
        public override void Validate() {
            ((EngineerFileObjectStatusItemModel[])BaseGrid.DataSource).Iterate(m => {
                // The first text with a forbidden character stops the loop, and its
                // ApplicationException reaches the caller.
                ValidateExclusionChar(m.Text);
            });
        }

        /// <summary>
        /// 保存データを作成します。
        /// </summary>
        public override void Save() {
            var currentObjectStatuses = ((EngineerFileObjectStatusItemModel[]) BaseGrid.DataSource).ToArray();
            Statuses.Settings.Iterate(m => {
                // A row matches only when both ObjectType and StatusNo agree, and the first match
                // wins. A setting with no matching row keeps its current text.
                m.Text = currentObjectStatuses.FirstOrDefault(s => s.ObjectType == m.ObjectType && s.StatusNo == m.StatusNo)
                    .GetOrDefault(s => s.Text, m.Text);
            });
        }
    }
}
