using System;

namespace VALRIVIA.Framework.Globalization.Localizer
{
	/// <summary>
	/// 一つのカルチャのリソース（カルチャ ファイルの内容）を表します。
	/// </summary>
	[Serializable]
	public class CultureEntity : AbstractEntity
	{
		private ResourceCollection _controlResource = new ResourceCollection();
		private ResourceCollection _statusBarResource = new ResourceCollection();
		private ResourceCollection _messageResource = new ResourceCollection();

		/// <summary>
		/// カルチャ名を取得または設定します。
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// コントロールのリソースを取得または設定します。
		/// </summary>
		public ResourceCollection ControlResource
		{
			get { return _controlResource; }
			set { _controlResource = value; }
		}

		/// <summary>
		/// ステータス バーのリソースを取得または設定します。
		/// </summary>
		public ResourceCollection StatusBarResource
		{
			get { return _statusBarResource; }
			set { _statusBarResource = value; }
		}

		/// <summary>
		/// メッセージのリソースを取得または設定します。
		/// </summary>
		public ResourceCollection MessageResource
		{
			get { return _messageResource; }
			set { _messageResource = value; }
		}
	}
}
