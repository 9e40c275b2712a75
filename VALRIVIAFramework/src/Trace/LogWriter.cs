using System;
using System.IO;
using System.Text;

namespace VALRIVIA.Framework.Trace
{
	/// <summary>
	/// ログ ファイルに文字列を追記します。
	/// </summary>
	/// <remarks>
	/// The file is "<see cref="Name"/>.log" in the temporary folder of the user, written in UTF-8.
	/// </remarks>
	public class LogWriter
	{
		private static readonly object SyncRoot = new object();

		private string _name = "trace";

		/// <summary>
		/// ログの名前を取得または設定します。ログ ファイルの名前になります。
		/// </summary>
		public string Name
		{
			get { return _name; }
			set { _name = value; }
		}

		private string Path
		{
			get { return System.IO.Path.Combine(System.IO.Path.GetTempPath(), (string.IsNullOrEmpty(_name) ? "trace" : _name) + ".log"); }
		}

		/// <summary>
		/// 文字列をそのままログ ファイルの末尾に追記します（改行は付けません）。
		/// </summary>
		/// <param name="message">書き込む文字列</param>
		public void Write(string message)
		{
			lock (SyncRoot)
			{
				File.AppendAllText(this.Path, message ?? string.Empty, Encoding.UTF8);
			}
		}
	}
}
