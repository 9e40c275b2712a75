using System;

namespace VALRIVIA.Framework
{
	/// <summary>
	/// XML シリアル化されるエンティティの基底クラスです。
	/// </summary>
	/// <remarks>
	/// Holds no state of its own, so derived entities serialise only their own public members.
	/// </remarks>
	[Serializable]
	public abstract class AbstractEntity
	{
		/// <summary>
		/// コンストラクタ
		/// </summary>
		protected AbstractEntity()
		{
		}

		/// <summary>
		/// このインスタンスの簡易コピーを作成します。
		/// </summary>
		/// <returns>フィールドを一つずつ写したコピー。参照型のフィールドは同じインスタンスを指します。</returns>
		protected object ShallowClone()
		{
			return this.MemberwiseClone();
		}
	}
}
