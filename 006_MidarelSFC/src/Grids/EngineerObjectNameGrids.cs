/*
 * Edits the object name settings of a project. SetValue copies each setting into a grid item,
 * hides rows whose type is unavailable and disables rows the system default does not enable.
 * SetDefault refills the texts from the message table, Validate checks them for forbidden
 * characters, and Save writes them back into the project by type. SetValue must run before the
 * other three, because they cast the grid's data source to the item array it assigns.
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
    /// 技術員設定ファイル作成ソフトのグリッド：[設定]－[オブジェクト名設定]に対応しています。
    /// </summary>
    public class EngineerObjectNameGrids : AbstractEngineerGrids {

        /// <summary>
        /// オブジェクト名を取得します。
        /// </summary>
        public EngineerFileObjectModel Objects { get; private set; }

        /// <summary>
        /// システムのデフォルトを取得します。
        /// </summary>
        private SystemModelDefault SystemDefault { get; }

        /// <summary>
        /// 初期化
        /// </summary>
        public EngineerObjectNameGrids(BasicGrid grid, MessageManager message, EngineerFileProjectModel project) : base(grid, message) {
            Objects = project.Objects;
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
                
                // The Type column's value list is built from the enum before the rows are bound.
                BaseGrid.SetValueListType<EngineerFileObjectType>("Type");
                
                // The grid edits copies, so the project's settings change only when Save runs.
                BaseGrid.DataSource = Objects.Settings.Select(
                    x => new EngineerFileObjectItemModel {Type = x.Type, Text = x.Text}).ToArray();

                BaseGrid.GetDataRows(false).Iterate(r => {
                    var type = r.GetValue("Type", EngineerFileObjectType.None);
                    // A row whose type is unavailable is hidden but stays in the data source, so
                    // SetDefault, Validate and Save still process it.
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
                ((EngineerFileObjectItemModel[]) BaseGrid.DataSource).Iterate(m => {
                    // Each row's text becomes the message for its type's default ID, including
                    // hidden and disabled rows.
                    m.Text = Message.GetMessage(m.Type.DefaultID());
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
            ((EngineerFileObjectItemModel[]) BaseGrid.DataSource).Iterate(m => {
                // The first text with a forbidden character stops the loop, and its
                // ApplicationException propagates to the caller.
                ValidateExclusionChar(m.Text);
            });
        }

        /// <summary>
        /// 保存データを作成します。
        /// </summary>
        public override void Save() {
            var currentObjects = ((EngineerFileObjectItemModel[]) BaseGrid.DataSource).ToArray();
            Objects.Settings.Iterate(m => {
                // Items are matched by Type, and the first match wins. A setting with no grid row
                // of that type keeps its current text.
                m.Text = currentObjects.FirstOrDefault(s => s.Type == m.Type).GetOrDefault(s => s.Text, m.Text);
            });
        }
    }
}
