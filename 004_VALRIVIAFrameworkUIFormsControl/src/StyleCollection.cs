/*
 * Holds StyleEntity items and finds one by its normalised window.control key. GetStyleEntity scans
 * the items in order and compares Key strings, so it works whether or not the list is sorted, and
 * it returns the first match. Clone builds a new collection from each entity's own Clone result.
 */
using System;
using VALRIVIA.Framework.Collections;
using System.Xml.Serialization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// スタイル エンティティのコレクションを表します。
	/// </summary>
	[XmlInclude(typeof(StyleEntity))]
	public class StyleCollection : GenericCollection<StyleEntity>, ICloneable
	{
		#region 複製			---------------------------------------------------------
        /// <summary>
        /// この インスタンスの複製を作成します。
        /// </summary>
        /// <returns>複製されたインスタンス</returns>
		public StyleCollection Clone()
		{
			StyleCollection list = new StyleCollection();
		
			foreach (StyleEntity e in this)
			{
                // Each item's Clone result is added, not the original reference.
                list.Add(e.Clone());
			}

			return list;
		}
        object ICloneable.Clone()
		{
			return this.Clone();
		}
		#endregion 複製


		#region 検索			---------------------------------------------------------
		/// <summary>
		/// スタイル エンティティを取得します。
		/// </summary>
        /// <param name="window">検索するウィンドウ名</param>
        /// <param name="control">検索するコントロール名</param>
        /// <returns>スタイルエンティティ</returns>
		public StyleEntity GetStyleEntity(string window, string control)
		{
			return GetStyleEntity(new StyleEntity(window, control));
		}

		/// <summary>
		/// スタイル エンティティを取得します。
		/// </summary>
        /// <param name="key">検索するキー</param>
        /// <returns>スタイルエンティティ</returns>
		public StyleEntity GetStyleEntity(StyleEntity key)
		{
			// A null key is rejected, because its Key is needed for every comparison.
			if (key == null)
			{
				throw new ArgumentNullException("key");
			}

			foreach (StyleEntity e in this)
			{
                // Key trims and upper-cases both parts, so ("Main ", "btnOk") matches ("main",
                // "BTNOK") as "MAIN.BTNOK".
                if (e.Key ==  key.Key )
                {
                    return e;
                }
			}

            // Returned when nothing matches, including when the collection is empty.
            return null;
		}
		#endregion 検索
	}
}
