/*
 * Lists the indoor units marked custom or generic in a read-only grid, one CustomViewModel per
 * row. Initialize sets dropdown heights, hides the power meter channel column when pulse input
 * cannot be used, and adds the header label. SetValue refreshes the power meter channel dropdown
 * items, builds the row array from the settings and binds it. The row initialization handler only
 * wraps BeginUpdate and EndUpdate.
 */
using System.Linq;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.Entity;

namespace Midarel.SFC.UI.Forms.Control
{
	/// <summary>
	/// カスタム (就寝を使用しない) グリッドビュー
	/// </summary>
	public partial class CustomGridView : AbstractGridView
	{
		#region Properties

		/// <summary>
		/// グリッド
		/// </summary>
		public override BasicGrid Grid => this.CustomGrid;

		/// <summary>
		/// Casts the DataSource to an array; before SetValue it is the designer BindingSource, so
		/// this returns an empty array.
		/// </summary>
		private CustomViewModel[] SourceItem
			=> this.Grid.DataSource as CustomViewModel[] ?? new CustomViewModel[0];

		#endregion Properties

		#region Constructors

		/// <summary>
		/// インスタンスを生成
		/// </summary>
		public CustomGridView()
		{
			this.InitializeComponent();
			// Without a grid the handler below is not attached.
			if (this.Grid == null)
				return;

			// 行が初期化される場合
			this.Grid.InitializeRow +=
				this.Grid_InitializeRow;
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
			// EndUpdate in finally pairs with BeginUpdate even on the early return.
			try
			{
				// リドロー抑止開始
				this.Grid.BeginUpdate();

				// 行の初期化
				if (e.ReInitialize == true)
					return;
			}
			catch (System.Exception ex)
			{
				this.ShowException(ex);
			}
			finally
			{
				// リドロー抑止終了
				this.Grid.EndUpdate();
			}
		}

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
			base.Initialize(message, parameter, settings);

			this.InitializeDropDownList();
			// Column hiding is decided once here from CanUsePulse; SetValue does not check it
			// again.
			this.InitializeHiddenColumns();
			this.AddNoHeaderLabel();
		}

		/// <summary>
		/// 設定から値を更新
		/// </summary>
		public override void SetValue()
		{
			// The channel dropdown is refreshed before rows are bound, so new rows show the
			// current channel items.
			this.TryBeginUpdate(() =>
			{
				// 電力チャンネルの設定値をドロップダウンリストに反映
				this.UpdateChannelDropDownItems(nameof(CustomViewModel.PowerMeterChannel), IOFunctions.PowerMeter, false);

				// カスタム or 汎用ユニットを取得
				var items = this.Settings.GetIndoors()
					.Where(s => s.IsCustom == true || s.IsGeneric == true)
					.Select(s => new CustomViewModel(s, this.Settings, this.Parameter.EquipmentEntity))
					.ToArray();
				// A new array replaces the source on each call, so all rows are rebuilt from the
				// current settings.
				this.Grid.DataSource = items;
			});
		}

		/// <summary>
		/// ドロップダウンリストを初期化
		/// </summary>
		private void InitializeDropDownList()
		{
			// ドロップダウン表示行数を変更
			this.Grid.SetAllValueListHeight();
		}

		/// <summary>
		/// 列を表示しない項目を初期化
		/// </summary>
		private void InitializeHiddenColumns()
		{
			if (this.Settings.CanUsePulse() == false)
				this.Grid.GetColumn(nameof(CustomViewModel.PowerMeterChannel)).Hidden = true;
		}

		#endregion Methods
	}
}
