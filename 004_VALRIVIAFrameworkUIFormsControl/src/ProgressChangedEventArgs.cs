/*
 * Immutable event data carrying a completion percentage and a message for progress reports.
 */
using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// プロセス完了度変更イベント情報クラスです。
	/// </summary>
	public class ProgressChangedEventArgs : EventArgs
	{
		private int _percentage;
		private string _message;

		/// <summary>
		/// プロセス完了度の取得
		/// </summary>
		public int Percentage
		{
			get { return this._percentage; }
		}

		/// <summary>
		/// プロセス説明文の取得
		/// </summary>
		public string Message
		{
			get { return this._message; }
		}

		/// <summary>
		/// プロセス完了度イベント情報クラスのインスタンスを初期化します。
		/// </summary>
		public ProgressChangedEventArgs(int percentage, string message)
		{
			// Both values are kept as passed; the percentage is neither checked nor clamped.
			this._percentage = percentage;
			this._message = message;
		}
	}
}
