/*
 * Holds ControlMapping entries. Clone builds a new collection and adds the result of each entry's
 * Clone() in enumeration order, so the copy does not share its list with this one;
 * ICloneable.Clone returns that same typed copy.
 */
using VALRIVIA.Framework.Collections;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// キーとコントロールの関連付けを格納するコレクションクラスです。
	/// </summary>
	public class ControlMappingCollection : GenericCollection<ControlMapping>, System.ICloneable
	{
		#region 公開メソッド

		/// <summary>
		/// このインスタンスのディープコピーを作成します。
		/// </summary>
		/// <returns></returns>
		public ControlMappingCollection Clone()
		{
			var coll = new ControlMappingCollection();
			foreach (ControlMapping entity in this)
			{
				coll.Add(entity.Clone());
			}
			return coll;
		}

		#endregion

		#region ICloneable メンバ

		object System.ICloneable.Clone()
		{
			return this.Clone();
		}

		#endregion
	}
}
