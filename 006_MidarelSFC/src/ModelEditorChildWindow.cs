/*
 * Edits capacity data for one outdoor or indoor node as an MDI child of ModelEditorMainWindow. The
 * constructor loads the sheet layout from the embedded resource matching NodeStates.IsOutdoor;
 * Initialize then sets the title, builds the matching AbstractCapacitySheets over that sheet and
 * wires events, and on Shown the sheet is filled. Row operations go through Sheets, clipboard and
 * step operations go straight to ModelSheet, and selection changes recompute which operations the
 * parent enables. Closing lowers the parent's child count and resets its operation state.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Manager;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.SFC.Sheets;
using Midarel.SFC.UI;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC
{
    /// <summary> 形式別機器容量入力ウィンドウ </summary>
    public partial class ModelEditorChildWindow : ModelEditorBaseWindow // Form
    {
        /// <summary>ノードの状態</summary>
        public NodeStateEntity NodeStates { get; private set; }

        /// <summary>周波数</summary>
        public int Frequency { get { return NodeStates.Frequency; } }

        /// <summary>ノード名</summary>
        public string NodeName { get { return NodeStates.NodeName; } }
        
        /// <summary>シートクラス</summary>
        protected AbstractCapacitySheets Sheets { get; private set; }

        /// <summary>親ウィンドウ</summary>
        protected ModelEditorMainWindow ParentWindow { get { return (ModelEditorMainWindow)MdiParent; } }
        
        /// <summary> 初期化</summary>
        /// <param name="parent">どのウィンドウに表示するか</param>
        /// <param name="equipments">機器情報</param>
        /// <param name="contextMenu">コンテキストメニュー</param>
        /// <param name="nodeStates">ノードの状態</param>
        public ModelEditorChildWindow(Form parent, Midarel.Entity.EquipmentCollection equipments, ContextMenuStrip contextMenu, NodeStateEntity nodeStates)
        {
            InitializeComponent();
            // parent must be a ModelEditorMainWindow, because ParentWindow casts MdiParent to that
            // type.
            MdiParent = parent;
            Equipments = equipments;
            NodeStates = nodeStates;
            
            ModelSheet.ContextMenuStrip = contextMenu;
            // Named after the sheets class that Initialize picks with the same IsOutdoor test.
            ModelSheet.Name = NodeStates.IsOutdoor ? nameof(OutdoorCapacitySheets) : nameof(IndoorCapacitySheets);
            // The stream is disposed once Load has read the layout bytes.
            using (var stream = new MemoryStream(NodeStates.IsOutdoor ? Resources.OutdoorCapacitySheet : Resources.IndoorCapacitySheet))
            {
                ModelSheet.Load(stream);
            }
        }
        
        /// <summary> ウィンドウが表示されたら</summary>
        private void Window_Shown(object sender, EventArgs e)
        {
            WaitingAction(() =>
            {
                // Sheets is assigned in Initialize; the ValueChanged handler is attached only
                // after SetValue, so filling the sheet does not mark the parent as unsaved.
                Sheets.SetValue();
                // 値が変更されたら保存済みフラグをOFF
                ModelSheet.ValueChanged += (s, ev) => { ParentWindow.IsSaved = false; };
            }, true, false);
        }
        
        /// <summary> ウィンドウが閉じられたら</summary>
        private void Window_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                // Each closed child lowers the parent's count, and the operation state returns to
                // Normal since this sheet's selection no longer applies; a failure is shown, not
                // rethrown.
                ParentWindow.ChildWindowCount--;
                ParentWindow.EnabledOperation = EnabledOperationType.Normal;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary> 初期化完了時</summary>
        protected override void Initialize()
        {
            base.Initialize();
            
            // 機器名作成
            var messageId = NodeStates.IsOutdoor ? MessageID.OutdoorEntry : MessageID.IndoorEntry;
            // The title is the entry message filled with frequency, customer and node text; Tag
            // holds the node name.
            Text = MessageManager.GetMessage(messageId, NodeStates.Frequency, NodeStates.Customer, NodeStates.Node.Text);
            Tag = NodeName;

            // シートクラスを初期化
            var equipment = Equipments.GetEquipment(NodeStates);
            // A node that is neither outdoor nor indoor leaves Sheets unassigned.
            if (NodeStates.IsOutdoor) { Sheets = new OutdoorCapacitySheets(ModelSheet, MessageManager, equipment.GetOutdoorModel(NodeStates.ModelNo, false)); }
            else if (NodeStates.IsIndoor) { Sheets = new IndoorCapacitySheets(ModelSheet, MessageManager, equipment.GetIndoorModel(NodeStates.ModelNo, false)); }

            // イベント設定
            Shown += Window_Shown;
            FormClosed += Window_FormClosed;
            // Activation, entering, block selection and cell clicks all recompute the parent's
            // enabled operations through ChangeControlEvent.
            Activated += (s, e) => { ChangeControlEvent(); };
            Enter += (s, e) => { ChangeControlEvent(); };
            ModelSheet.BlockSelected += (s, e) => { ChangeControlEvent(); };
            ModelSheet.CellClick += (s, e) => { ChangeControlEvent(); };
        }
        
        /// <summary> 増やし</summary>
        protected internal void Add()
        {
            Sheets.Add();
            // Row counts and selection may have changed, so the parent's operation state is
            // recomputed.
            ChangeParentControl();
        }
        
        /// <summary> コピー</summary>
        protected internal void Copy()
        {
            // Clipboard operations act on the sheet directly and do not recompute the parent's
            // operation state.
            ModelSheet.UICopy();
        }
        
        /// <summary> 切り取り</summary>
        protected internal void Cut()
        {
            ModelSheet.UICut();
        }

        /// <summary> 貼り付け</summary>
        protected internal void Paste()
        {
            ModelSheet.UIPaste();
        }
        
        /// <summary> 減らし</summary>
        /// <returns>false when the user cancelled the confirmation</returns>
        protected internal bool Remove()
        {
            // Returns false with the sheet untouched unless the user answers OK.
            if (ShowConfirmMessage(MessageID.DeteteRow, MessageBoxIcon.Question) != DialogResult.OK) return false;
            Sheets.Remove();
            ChangeParentControl();
            return true;
        }
        
        /// <summary> 行コピー</summary>
        protected internal void RowCopy(int count)
        {
            // count is passed unchanged to Sheets.Copy; the parent state is then recomputed as
            // after Add.
            Sheets.Copy(count);
            ChangeParentControl();
        }

        /// <summary> 増やし</summary>
        protected internal void Increment()
        {
            ModelSheet.Increment();
        }

        /// <summary> 減らし</summary>
        protected internal void Decrement()
        {
            ModelSheet.Decrement();
        }

        /// <summary> コントロールの状態に変更があった場合のイベント </summary>
        private void ChangeControlEvent()
        {
            // Errors are shown rather than escaping the event handler. ChangeParentControl
            // reselects the node in its tree view and picks the parent state in priority order:
            // two or more selected rows, all enabled, give SheetSelectionMultiRow; exactly one
            // enabled row gives SheetSelectionSingleRow; otherwise a locked cell forces Normal
            // even with an active cell; an active cell alone gives SheetSelectionCell. For
            // example, one disabled row selected, no locked cell and an active cell yield
            // SheetSelectionCell.
            try { ChangeParentControl(); }
            catch (Exception e) { ShowException(e); }
        }
        
        /// <summary> 親コントロールを変更する</summary>
        private void ChangeParentControl()
        {
            // 選択行を取得
            var selectedRows = ModelSheet.GetSelectedRowItems(false);

            // 選択行が1行かつ、すべて有効な行の場合は行コピー可能
            var canRowCopy = selectedRows.Length == 1 && selectedRows.All(r => r.Enabled);

            // 選択行が2行以上でかつ、すべて有効な行の場合は増減操作可能
            var canOperationRow = selectedRows.Length > 1 && selectedRows.All(r => r.Enabled);

            // アクティブセルがあるかどうか
            var hasActiveCell = !ModelSheet.ActivePosition.IsEmpty;

            // シートにロックセルがあるかどうか
            var isLockCell = ModelSheet.CheckLockedCell();

            // 選択しているノードを再度選択
            NodeStates.Node.TreeView.SelectedNode = NodeStates.Node;
            
            // 編集操作
            ParentWindow.EnabledOperation = canOperationRow ? EnabledOperationType.SheetSelectionMultiRow : canRowCopy ? EnabledOperationType.SheetSelectionSingleRow : isLockCell ? EnabledOperationType.Normal : hasActiveCell ? EnabledOperationType.SheetSelectionCell : EnabledOperationType.Normal;
        }
    }
}
