namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 入力チェックを行うクラスが実装するインターフェイスです。
	/// </summary>
	public interface IValidator
	{
		/// <summary>
		/// 最後の検証で値が妥当と判断されたかどうかを取得します。
		/// </summary>
		bool IsValid { get; }

		/// <summary>
		/// 検証を実行し、結果を <see cref="IsValid"/> に設定します。
		/// </summary>
		void Validate();
	}
}
