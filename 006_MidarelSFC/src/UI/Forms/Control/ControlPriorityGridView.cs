/*
 * Shows the control priority list from the settings in a grid whose Objects and Priority columns
 * are dropdown lists. After construction, Initialize must be called: it runs base setup, sets
 * dropdown heights, fills the Objects list from ControlPriorityObjects and adds the header label.
 * SetValue then binds the grid to the settings' Priorites collection. When a row is first
 * initialized, a row whose Objects is not Control gets its own copy of the priority list without
 * the first item. Any cell update raises OnEdited, and losing focus leaves edit mode.
 */
using System;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.Collections;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
	/// <summary>
	/// 優先度グリッドビュー
	/// </summary>
	public partial class ControlPriorityGridView : AbstractGridView
	{
		#region Properties

		/// <summary>
		/// グリッド
		/// </summary>
		public override BasicGrid Grid => this.ControlPriorityGrid;

		/// <summary>
		/// グリッドのデータソースを取得または設定
		/// インスタンスが設定されていない場合、空のインスタンスを生成
		/// </summary>
		private ControlPriorityCollection SourceItems
			=> this.Grid.DataSource as ControlPriorityCollection ?? new ControlPriorityCollection();

		#endregion Properties

		#region Constructors

		/// <summary>
		/// インスタンスを生成
		/// </summary>
		public ControlPriorityGridView()
		{
			// Creates ControlPriorityGrid, which Grid returns, so the event hookups below depend
			// on it.
			this.InitializeComponent();

			if (this.Grid == null)
				return;

			// 行が初期化される場合
			this.Grid.InitializeRow +=
				this.Grid_InitializeRow;

			// セルが更新された後
			this.Grid.AfterCellUpdate +=
				this.Grid_AfterCellUpdate;

			// フォーカスを失った場合
			this.Grid.LostFocus +=
				(_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
		}

		#endregion Constructors

		#region Event-handlers

		/// <summary>
		/// グリッドの行初期化時
		/// </summary>
		/// <param name="sender">イベント発生元</param>
		/// <param name="e">イベント引数</param>
		private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
		{
			// BeginUpdate sits inside the try so that the finally block calls EndUpdate even on
			// the early returns.
			try
			{
				// リドロー抑止開始
				this.Grid.BeginUpdate();

				// 行の初期化
				if (e.ReInitialize == true)
					return;

				// 先頭の対象以外は、優先度の先頭項目を選択できないようにする
				if (this.SourceItems[e.Row.Index].Objects == ControlPriorityObjects.Control)
					return;

				// The Priority column is found by the entity property name, so renaming the
				// property renames the lookup.
				var priorityColumn = this.Grid.GetColumn(nameof(ControlPriorityEntity.Priority));
				// If the column has no ValueList, the row keeps the column default.
				if (!(priorityColumn.ValueList is ValueList valueList))
					return;

				// A clone is edited so only this row loses the first item; removing from the
				// column's list would affect every row.
				var newValueList = valueList.Clone();
				newValueList.ValueListItems.RemoveAt(0);
				// Sets the clone's item height from the source list so this row's dropdown matches
				// the others.
				newValueList.ItemHeight = valueList.ItemHeight;
				// A cell-level ValueList takes the place of the column's list for this one cell.
				e.Row.Cells[priorityColumn].ValueList = newValueList;
			}
			catch (Exception ex)
			{
				// Errors, such as RemoveAt on an empty list, are shown rather than thrown out of
				// the grid event.
				this.ShowException(ex);
			}
			finally
			{
				// リドロー抑止終了
				this.Grid.EndUpdate();
			}
		}

		/// <summary>
		/// セルが更新された後
		/// </summary>
		/// <param name="sender">イベント発生元</param>
		/// <param name="e">イベント引数</param>
		private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
			=> this.OnEdited(new EventArgs());

		#endregion Event-handlers

		#region Methods

		/// <summary>
		/// 初期化（オーバライド）
		/// </summary>
		/// <param name="message">メッセージを処理するインスタンス</param>
		/// <param name="parameter">パラメータ</param>
		/// <param name="settings">設定</param>
		public override void Initialize(
			MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
		{
			// Base initialization runs before the dropdown and header setup below.
			base.Initialize(message, parameter, settings);

			this.InitializeDropDownList();
			this.AddNoHeaderLabel();
		}

		/// <summary>
		/// 設定から値を更新
		/// </summary>
		public override void SetValue()
		{
			this.TryBeginUpdate(() =>
			{
				// SourceItems reads rows back by casting this DataSource to
				// ControlPriorityCollection; until this runs the designer BindingSource is the
				// source and the cast yields a new empty collection.
				this.Grid.DataSource = this.Settings.ControlCommunicationSetting.Priorites;
			});
		}

		/// <summary>
		/// ドロップダウンリストを初期化
		/// </summary>
		private void InitializeDropDownList()
		{
			// ドロップダウン表示行数を変更
			this.Grid.SetAllValueListHeight();

			// コンボボックスリストを追加
			this.Grid.SetValueListType<ControlPriorityObjects>(nameof(ControlPriorityEntity.Objects));
		}

		#endregion Methods
	}
}
