using System.Security.Permissions;

namespace VALRIVIA.Framework.Net.WhoIs
{
	/// <summary>
	/// WhoIs异常
	/// </summary>
	public class WhoIsException : System.ApplicationException
	{
		/// <summary>
		/// 初始化WhoIs异常的新实例
		/// </summary>
		/// <param name="message">解释异常原因的错误信息</param>
        internal WhoIsException(string message)
            : base(message)
		{
		}

		/// <summary>
		/// 初始化WhoIs异常的新实例
		/// </summary>
		/// <param name="message">解释异常原因的错误信息</param>
		/// <param name="innerException">导致当前异常的异常</param>
		internal WhoIsException(string message, System.Exception innerException)
            : base(message, innerException)
		{
		}
	}
}
