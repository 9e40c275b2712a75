namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="CustomValidator.CustomValidate"/> イベントを処理するメソッドを表します。
	/// </summary>
	public delegate void CustomValidateEventHandler(object sender, CustomValidateEventArgs e);
}
