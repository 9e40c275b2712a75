namespace VALRIVIA.Framework.Parameter
{
	/// <summary>
	/// フォームを操作するユーザーを表します。
	/// </summary>
	public class User
	{
	}
}
