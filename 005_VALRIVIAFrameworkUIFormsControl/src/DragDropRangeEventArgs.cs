/*
 * Carries the drop selection to DragDropRange event handlers. The internal constructor sets the
 * item once, and Item exposes it read-only.
 */
namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// DragDropRange コントロールの DragDropRange イベントに関連づけられているデータです。
	/// </summary>
	public class DragDropRangeEventArgs : System.EventArgs
	{
		#region メンバ変数の宣言
		DragDropRangeItem _item;
		#endregion

		#region プロパティの定義
		/// <summary>
		/// ドロップ選択アイテムを取得します。
		/// </summary>
		public DragDropRangeItem Item
		{
			get
			{
				return _item;
			}
		}
		#endregion

		#region コンストラクタ
		internal DragDropRangeEventArgs( DragDropRangeItem item )
		{
			_item = item;
		}
		#endregion
	}
}
