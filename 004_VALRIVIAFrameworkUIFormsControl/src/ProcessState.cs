namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 処理の状態を表します。
	/// </summary>
	/// <remarks>
	/// Callers name one state under several spellings; each spelling is kept and shares the value
	/// of its group, so synonyms compare equal.
	/// </remarks>
	public enum ProcessState
	{
		/// <summary>
		/// 処理中です。
		/// </summary>
		Start = 0,
		/// <summary><see cref="Start"/> と同じです。</summary>
		Running = Start,
		/// <summary><see cref="Start"/> と同じです。</summary>
		Executing = Start,

		/// <summary>
		/// 処理が完了しました。
		/// </summary>
		Complete = 1,
		/// <summary><see cref="Complete"/> と同じです。</summary>
		Completed = Complete,
		/// <summary><see cref="Complete"/> と同じです。</summary>
		Completion = Complete,
		/// <summary><see cref="Complete"/> と同じです。</summary>
		Finished = Complete,

		/// <summary>
		/// 処理が取り消されました。
		/// </summary>
		Cancel = 2,
		/// <summary><see cref="Cancel"/> と同じです。</summary>
		Cancelled = Cancel,
		/// <summary><see cref="Cancel"/> と同じです。</summary>
		Canceled = Cancel,

		/// <summary>
		/// 処理がエラーで終了しました。
		/// </summary>
		Error = 3,
		/// <summary><see cref="Error"/> と同じです。</summary>
		Errored = Error,
		/// <summary><see cref="Error"/> と同じです。</summary>
		Failed = Error,

		/// <summary>
		/// 処理が中断されました。
		/// </summary>
		Abort = 4
	}
}
