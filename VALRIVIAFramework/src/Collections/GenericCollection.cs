using System;
using System.Collections;
using System.Collections.Generic;

namespace VALRIVIA.Framework.Collections
{
	/// <summary>
	/// 型指定されたエンティティのコレクションの基底クラスです。
	/// </summary>
	/// <remarks>
	/// The whole <see cref="List{T}"/> API (Sort, BinarySearch, Find, GetRange...) is available to the
	/// derived collections, and XmlSerializer writes the elements as an array.
	/// </remarks>
	/// <typeparam name="T">要素の型</typeparam>
	[Serializable]
	public class GenericCollection<T> : List<T>, ICloneable
	{
		/// <summary>
		/// 空のコレクションを作成します。
		/// </summary>
		public GenericCollection()
		{
		}

		/// <summary>
		/// 初期容量を指定して空のコレクションを作成します。
		/// </summary>
		/// <param name="capacity">初期容量</param>
		public GenericCollection(int capacity)
			: base(capacity)
		{
		}

		/// <summary>
		/// 指定した要素をコピーしたコレクションを作成します。
		/// </summary>
		/// <param name="collection">コピーする要素</param>
		public GenericCollection(IEnumerable<T> collection)
			: base(collection)
		{
		}

		/// <summary>
		/// このコレクションを非ジェネリックのリストとして取得します。
		/// </summary>
		protected IList List
		{
			get { return this; }
		}

		/// <summary>
		/// このコレクションのコピーを作成します。
		/// </summary>
		/// <returns>コピーされたコレクション</returns>
		public GenericCollection<T> Clone()
		{
			return (GenericCollection<T>)this.CloneableClone();
		}

		/// <summary>
		/// このコレクションのコピーを作成します。
		/// </summary>
		/// <remarks>
		/// The copy has the same runtime type as this collection (it needs a parameterless
		/// constructor) and holds the elements in the same order; elements that are
		/// <see cref="ICloneable"/> are cloned, the others are shared.
		/// </remarks>
		/// <returns>コピーされたコレクション</returns>
		protected virtual object CloneableClone()
		{
			var copy = (GenericCollection<T>)Activator.CreateInstance(this.GetType(), true);
			foreach (T item in this)
			{
				var cloneable = item as ICloneable;
				copy.Add(cloneable != null ? (T)cloneable.Clone() : item);
			}
			return copy;
		}

		object ICloneable.Clone()
		{
			return this.CloneableClone();
		}
	}
}
