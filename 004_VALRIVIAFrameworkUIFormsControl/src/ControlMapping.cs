using System;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// キーとコントロールを紐付ける為のクラスです。
	/// </summary>
	public class ControlMapping : AbstractEntity, IComparable, IComparable<ControlMapping>
	{
		#region メンバ

		private string _key = string.Empty;
		private System.Windows.Forms.Control _control;

		#endregion

		#region プロパティ

		/// <summary>
		/// キーを取得または設定します。
		/// </summary>
		public string Key
		{
			get { return _key; }
			set { _key = value; }
		}

		/// <summary>
		/// ControlのNameです。
		/// </summary>
		public string Name
		{
			get
			{
				if (_control == null)
				{
					return string.Empty;
				}
				else
				{
					return _control.Name;
				}
			}
		}

		/// <summary>
		/// コントロールを取得または設定します。
		/// </summary>
		public System.Windows.Forms.Control Control
		{
			get { return _control; }
			set { _control = value; }
		}

		#endregion

		#region コンストラクタ

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public ControlMapping()
		{
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="control">コントロール</param>
		public ControlMapping(System.Windows.Forms.Control control)
		{
			_control = control;
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="key">キー</param>
		/// <param name="control">コントロール</param>
		public ControlMapping(string key, System.Windows.Forms.Control control)
		{
			_key = key;
			_control = control;
		}

		#endregion

		#region 公開メソッド

		/// <summary>
		/// このインスタンスのシャローコピーを作成します。
		/// </summary>
		/// <returns></returns>
		public ControlMapping Clone()
		{
			// The copy shares the same Control instance.
			return (ControlMapping)base.ShallowClone();
		}

		#endregion

		#region IComparable メンバ

		/// <summary>
		/// 指定されたオブジェクトと現在のオブジェクトを比較し、それらの相対順序に基づいて、
		/// 2 つの値が等しいかまたは一方の値が他方の値の前か後かを示す整数値を返します。
		/// </summary>
		/// <param name="obj">このインスタンスと比較するオブジェクト</param>
		/// <returns>このインスタンスと value の相対順序を示す値。</returns>
		public int CompareTo(object obj)
		{
			if (!(obj is ControlMapping)) throw new ArgumentException("obj");

			return CompareTo((ControlMapping)obj);
		}

		#endregion

		#region IComparable<ControlMapping> メンバ

		/// <summary>
		/// このインスタンスを別のオブジェクトと比較して、並べ替え順序における
		/// 両インスタンスの相対順序を示す整数を返します。
		/// </summary>
		/// <param name="other">このインスタンスと比較する別のオブジェクト</param>
		/// <returns>その値によって、このインスタンスが比較対象オブジェクトより前に
		/// あるか、後にあるか、同じ位置にあるかが決まる数値。</returns>
		public int CompareTo(ControlMapping other)
		{
			if (other == null) throw new ArgumentNullException("other");

			// Ordering is by Key alone with an ordinal-insensitive culture comparison; a null Key
			// throws here.
			return Key.CompareTo(other.Key);
		}

		#endregion

		#region 等価比較

		/// <summary>
		/// このオブジェクトが指定されたオブジェクトと等しいかどうかを示す値を返します。
		/// </summary>
		/// <param name="entity">このインスタンスと比較するオブジェクト</param>
		/// <returns>キーが等しい場合は true。それ以外は false。</returns>
		public bool Equals(ControlMapping entity)
		{
			if (entity == null)
			{
				// A null argument throws NullReferenceException rather than returning false.
				throw new NullReferenceException();
			}

			// Equality compares only Key; the control is ignored.
			return (entity.Key == Key);
		}

		#endregion
	}
}
