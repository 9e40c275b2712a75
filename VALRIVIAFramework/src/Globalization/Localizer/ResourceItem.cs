using System;
using System.Globalization;
using System.Xml;

namespace VALRIVIA.Framework.Globalization.Localizer
{
	/// <summary>
	/// コンボ ボックスやリスト ボックスの一つの項目のリソースを表します。
	/// </summary>
	/// <remarks>
	/// Bound with DisplayMember "Content" and ValueMember "Value".
	/// </remarks>
	[Serializable]
	public class ResourceItem
	{
		private object _value;

		/// <summary>
		/// 空の項目を作成します（XML シリアル化用）。
		/// </summary>
		public ResourceItem()
		{
		}

		/// <summary>
		/// 表示内容を指定して項目を作成します。値は表示内容と同じです。
		/// </summary>
		/// <param name="content">表示内容</param>
		public ResourceItem(string content)
			: this(content, null, content)
		{
		}

		/// <summary>
		/// 任意の項目から項目を作成します。表示内容と値はその項目の文字列表現です。
		/// </summary>
		/// <param name="item">項目</param>
		public ResourceItem(object item)
			: this(Convert.ToString(item, CultureInfo.CurrentCulture))
		{
		}

		/// <summary>
		/// 表示内容、説明、値を指定して項目を作成します。
		/// </summary>
		/// <param name="content">表示内容</param>
		/// <param name="description">説明</param>
		/// <param name="value">値</param>
		public ResourceItem(string content, string description, object value)
		{
			this.Content = content;
			this.Description = description;
			this.Value = value;
		}

		/// <summary>
		/// 表示内容を取得または設定します。
		/// </summary>
		public string Content { get; set; }

		/// <summary>
		/// 説明を取得または設定します。
		/// </summary>
		public string Description { get; set; }

		/// <summary>
		/// 値を取得または設定します。
		/// </summary>
		/// <remarks>
		/// A value written from code keeps its type in the XML (xsi:type); a value typed into the
		/// file without a type is read as its text.
		/// </remarks>
		public object Value
		{
			get { return _value; }
			set
			{
				var nodes = value as XmlNode[];
				if (nodes != null)
				{
					string text = string.Empty;
					foreach (XmlNode node in nodes)
					{
						if (node.NodeType != XmlNodeType.Attribute) text += node.InnerText;
					}
					_value = text;
				}
				else
				{
					_value = value;
				}
			}
		}

		/// <summary>
		/// 項目が有効かどうかを取得または設定します。null の場合は変更しません。
		/// </summary>
		public bool? Enabled { get; set; }

		/// <summary>
		/// 項目を表示するかどうかを取得または設定します。null の場合は変更しません。
		/// </summary>
		public bool? Visible { get; set; }

		/// <summary>
		/// 表示内容を返します。
		/// </summary>
		public override string ToString()
		{
			return this.Content ?? string.Empty;
		}
	}
}
