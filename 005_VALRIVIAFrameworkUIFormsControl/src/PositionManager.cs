using GrapeCity.Win.ElTabelleSheet;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 位置情報を保存するクラスです。
	/// </summary>
	internal class PositionManager
	{
		/// <summary>
		/// 位置情報をロードします。
		/// </summary>
		/// <param name="control">鏡の対象となるシートです。</param>
		public void Load( Sheet control )
		{
		}

		/// <summary>
		/// 位置情報をセーブします。
		/// </summary>
		/// <param name="control">鏡の対象となるシートです。</param>
		public void Save( Sheet control )
		{
		}
	}
}
