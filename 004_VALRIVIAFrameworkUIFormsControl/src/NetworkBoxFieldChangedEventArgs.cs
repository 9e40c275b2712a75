using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="NetworkBox.FieldChanged"/> イベントのデータを提供します。
	/// </summary>
	public class NetworkBoxFieldChangedEventArgs : EventArgs
	{
		private int _fieldIndex;
		private string _value;

		/// <summary>
		/// 変更されたフィールドのインデックス (0 から 3) を取得します。
		/// </summary>
		public int FieldIndex
		{
			get { return _fieldIndex; }
		}

		/// <summary>
		/// 変更後のフィールドの値を取得します。
		/// </summary>
		public string Value
		{
			get { return _value; }
		}

		/// <summary>
		/// フィールドのインデックスと値を指定して、インスタンスを初期化します。
		/// </summary>
		public NetworkBoxFieldChangedEventArgs(int fieldIndex, string value)
		{
			_fieldIndex = fieldIndex;
			_value = value;
		}
	}
}
