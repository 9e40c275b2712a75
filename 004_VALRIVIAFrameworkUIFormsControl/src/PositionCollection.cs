using System;
using VALRIVIA.Framework.Collections;
using System.Xml.Serialization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ステータス エンティティのコレクションを表します。
	/// </summary>
	[XmlInclude(typeof(PositionEntity))]
	public class PositionCollection : GenericCollection<PositionEntity>
	{
		#region 検索			---------------------------------------------------------
		/// <summary>
		/// リソース エンティティを取得します。
		/// </summary>
		/// <param name="key">検索するステータスキー</param>
		public PositionEntity GetPositionEntity(string key)
		{
			// Binary search assumes the list is sorted by Key; a negative index means no match.
			int index = this.BinarySearch(new PositionEntity(key));
			if (index > -1)
			{
				return (this[index]);
			}
			return null;
		}
		#endregion 検索

		#region リソース設定	---------------------------------------------------------
		/// <summary>
		/// リソース エンティティを設定します。
		/// </summary>
		/// <param name="key">更新するキー</param>
		/// <param name="entity">更新するリソース エンティティ</param>
		public void SetPositionEntity(string key, PositionEntity entity)
		{
			// Key で取得
			PositionEntity old = this.GetPositionEntity(key);

			// Key で取得できない場合は追加
			if (old == null)
			{
				old = new PositionEntity(key);
				this.Add(old);
				// Re-sorts after each append so later binary searches by key stay correct.
				this.Sort();
			}

			// 取得できた場合は設定
			old.Location = entity.Location;
			// Only Location, Size and State are copied; the stored entry keeps its own key, not
			// the key on entity.
			old.Size = entity.Size;
			old.State = entity.State;
		}
		#endregion リソース設定
	}
}
