using System;
using System.Collections;
using System.Collections.Generic;
using VALRIVIA.Framework.Util;
using VALRIVIA.Framework.Globalization.Localizer;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 入力チェッククラスのコレクションを表します。
	/// </summary>
	public class ValidatorCollection : ICollection
	{
		/// <summary>
		/// Holds IValidator items in insertion order; the list itself does no type check, so only
		/// Add keeps it typed.
		/// </summary>
		ArrayList _data;

		/// <summary>
		/// コレクション内の要素数を取得します。
		/// </summary>
		public int Count
		{
			get { return this._data.Count; }
		}

		/// <summary>
		/// コレクションが読み取り専用かどうかを示す値を取得します。
		/// </summary>
		public bool IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		/// コレクションへの同期を取得します。
		/// </summary>
		public bool IsSynchronized
		{
			get { return false; }
		}

		/// <summary>
		/// 指定したインデックス位置にある入力チェッククラスを取得します。
		/// </summary>
		/// <param name="index">取得する入力チェッククラスのインデックス</param>
		public IValidator this[int index]
		{
			// The cast fails for an item that is not an IValidator; an index outside 0..Count-1
			// throws from the list.
			get { return (IValidator)this._data[index]; }
		}

		/// <summary>
		/// コレクションの同期に使用している現在のインスタンスを取得します。
		/// </summary>
		public object SyncRoot
		{
			// The collection itself is the lock object, so callers that lock it share one lock
			// with any other code locking this instance.
			get { return this; }
		}

		/// <summary>
		/// <see cref="ValidatorCollection"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public ValidatorCollection()
		{
			this._data = new ArrayList();
		}

		/// <summary>
		/// オブジェクトをコレクションの末尾に追加します。
		/// </summary>
		/// <param name="validator">コレクションの末尾に追加する入力チェッククラス</param>
		public void Add(IValidator validator)
		{
			this._data.Add(validator);
		}

		/// <summary>
		/// ある値がコレクション内にあるかどうかを判断します。
		/// </summary>
		/// <param name="validator">コレクション内で検索する <see cref="IValidator"/> インターフェイスを実装したオブジェクト</param>
		/// <returns>値が見つかった場合は <c>true</c>／見つからなかった場合は <c>false</c></returns>
		public bool Contains(IValidator validator)
		{
			return this._data.Contains(validator);
		}

		/// <summary>
		/// ArrayCollection を <see cref="Array"/> にコピーします。 
		/// </summary>
		/// <param name="array">コレクションからコピーされる要素の転送先である、一次元の <see cref="Array"/></param>
		/// <param name="index">コピーを開始する array で、0 から始まるインデックス</param>
		public void CopyTo(Array array, int index)
		{
			// Writes items one by one from index onward, so array must have room for Count slots
			// from index; a short array throws partway, leaving earlier slots written.
			System.Collections.IEnumerator myEnumerator = this.GetEnumerator();
			while (myEnumerator.MoveNext())
			{
				array.SetValue(myEnumerator.Current, index);
				index += 1;
			}
		}

		/// <summary>
		/// コレクションを反復処理する列挙子を返します。
		/// </summary>
		/// <returns><see cref="IEnumerator"/> インターフェイスを実装したオブジェクト</returns>
		public IEnumerator GetEnumerator()
		{
			return this._data.GetEnumerator();
		}

		/// <summary>
		/// コレクションから項目を削除します。
		/// </summary>
		/// <param name="validator">コレクションから削除する <see cref="IValidator"/> インターフェイスを実装したオブジェクト</param>
		public void Remove(IValidator validator)
		{
			// Removes only the first equal item; removing an item not in the list does nothing.
			this._data.Remove(validator);
		}
	}
}
