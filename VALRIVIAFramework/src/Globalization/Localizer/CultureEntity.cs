using System;

namespace VALRIVIA.Framework.Globalization.Localizer
{
	/// <summary>
	/// 一つのカルチャのリソース（カルチャ ファイルの内容）を表します。
	/// </summary>
	/// <remarks>
	/// The culture file is this class in XmlSerializer form, for example:
	/// <code>
	/// &lt;CultureEntity&gt;&lt;Name&gt;ja&lt;/Name&gt;
	///   &lt;ControlResource&gt;&lt;ResourceEntity&gt;&lt;Window&gt;MainForm&lt;/Window&gt;&lt;Control&gt;OkButton&lt;/Control&gt;&lt;Text&gt;OK&lt;/Text&gt;&lt;/ResourceEntity&gt;&lt;/ControlResource&gt;
	///   &lt;MessageResource&gt;&lt;ResourceEntity&gt;&lt;No&gt;101&lt;/No&gt;&lt;Text&gt;Saved.&lt;/Text&gt;&lt;/ResourceEntity&gt;&lt;/MessageResource&gt;
	/// &lt;/CultureEntity&gt;
	/// </code>
	/// A collection missing from the file stays empty.
	/// </remarks>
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
