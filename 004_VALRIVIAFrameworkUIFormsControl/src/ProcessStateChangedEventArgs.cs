/*
 * Immutable event data pairing a ProcessState with a message and an optional exception; both
 * shorter overloads chain to the three-argument constructor.
 */
using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// プロセス状態変更イベント情報クラスです。
	/// </summary>
	public class ProcessStateChangedEventArgs : EventArgs
	{
		private ProcessState _state;
		private string _message;
		private Exception _ex;

		/// <summary>
		/// プロセス状態の取得
		/// </summary>
		public ProcessState State
		{
			get { return this._state; }
		}

		/// <summary>
		/// プロセス説明文の取得
		/// </summary>
		public string Message
		{
			get { return _message; }
		}

		/// <summary>
		/// 例外情報の取得
		/// </summary>
		public Exception Exception
		{
			get { return this._ex; }
		}

		/// <summary>
		/// プロセスイベント情報クラスのインスタンスを初期化します。
		/// </summary>
		public ProcessStateChangedEventArgs(ProcessState state, string message) : this(state, message, null) { }

		/// <summary>
		/// プロセスイベント情報クラスのインスタンスを初期化します。
		/// </summary>
		public ProcessStateChangedEventArgs(ProcessState state, Exception ex) : this(state, ex.Message, ex) { }

		/// <summary>
		/// プロセスイベント情報クラスのインスタンスを初期化します。
		/// </summary>
		public ProcessStateChangedEventArgs(ProcessState state, string message, Exception ex)
		{
			// When built from an exception, Message copies ex.Message, and a null ex throws before
			// any field is set. The message-only overload leaves Exception null.
			this._state = state;
			this._message = message;
			this._ex = ex;
		}
	}
}
