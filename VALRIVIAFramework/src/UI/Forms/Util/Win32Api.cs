using System;
using System.Runtime.InteropServices;

namespace VALRIVIA.Framework.UI.Forms.Util
{
	/// <summary>
	/// user32.dll のウィンドウ関数を呼び出します。Windows でのみ使用できます。
	/// </summary>
	public static class Win32Api
	{
		/// <summary>
		/// ウィンドウを作成したスレッドとプロセスの識別子を取得します。
		/// </summary>
		[DllImport("user32.dll")]
		public static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint processId);

		/// <summary>
		/// フォアグラウンド ウィンドウのハンドルを取得します。
		/// </summary>
		[DllImport("user32.dll")]
		public static extern IntPtr GetForegroundWindow();

		/// <summary>
		/// ウィンドウをフォアグラウンドにしてアクティブにします。
		/// </summary>
		[DllImport("user32.dll")]
		[return: MarshalAs(UnmanagedType.Bool)]
		public static extern bool SetForegroundWindow(IntPtr hWnd);

		/// <summary>
		/// 2 つのスレッドの入力処理を接続または切り離します。
		/// </summary>
		[DllImport("user32.dll")]
		[return: MarshalAs(UnmanagedType.Bool)]
		public static extern bool AttachThreadInput(uint idAttach, uint idAttachTo, [MarshalAs(UnmanagedType.Bool)] bool attach);

		/// <summary>
		/// ウィンドウを Z オーダーの先頭に移動します。
		/// </summary>
		[DllImport("user32.dll")]
		[return: MarshalAs(UnmanagedType.Bool)]
		public static extern bool BringWindowToTop(IntPtr hWnd);
	}
}
