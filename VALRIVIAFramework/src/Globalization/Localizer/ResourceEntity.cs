using System;
using System.Collections.Generic;

namespace VALRIVIA.Framework.Globalization.Localizer
{
	/// <summary>
	/// 一つのコントロール、セル、またはメッセージのリソースを表します。
	/// </summary>
	/// <remarks>
	/// The key is the message number <see cref="No"/>, or the names <see cref="Window"/>,
	/// <see cref="Control"/>, <see cref="Column"/> and <see cref="Row"/>. Names compare without
	/// regard to case, and a missing name equals an empty one.
	/// </remarks>
	[Serializable]
	public class ResourceEntity : AbstractEntity, IComparable<ResourceEntity>, IComparable
	{
		private List<ResourceItem> _items = new List<ResourceItem>();

		/// <summary>
		/// 空のエンティティを作成します。
		/// </summary>
		public ResourceEntity()
		{
		}

		/// <summary>
		/// ウィンドウ名とコントロール名をキーとするエンティティを作成します。
		/// </summary>
		/// <param name="window">ウィンドウ名</param>
		/// <param name="control">コントロール名</param>
		public ResourceEntity(string window, string control)
		{
			this.Window = window;
			this.Control = control;
		}

		/// <summary>
		/// ウィンドウ名、コントロール名、列、行をキーとするエンティティを作成します。
		/// </summary>
		/// <param name="window">ウィンドウ名</param>
		/// <param name="control">コントロール名</param>
		/// <param name="column">列</param>
		/// <param name="row">行</param>
		public ResourceEntity(string window, string control, string column, string row)
			: this(window, control)
		{
			this.Column = column;
			this.Row = row;
		}

		/// <summary>
		/// メッセージ番号をキーとするエンティティを作成します。
		/// </summary>
		/// <param name="no">メッセージ番号</param>
		public ResourceEntity(int no)
		{
			this.No = no;
		}

		/// <summary>メッセージ番号を取得または設定します。</summary>
		public int? No { get; set; }

		/// <summary>ウィンドウ名を取得または設定します。</summary>
		public string Window { get; set; }

		/// <summary>コントロール名を取得または設定します。</summary>
		public string Control { get; set; }

		/// <summary>列を取得または設定します。</summary>
		public string Column { get; set; }

		/// <summary>行を取得または設定します。</summary>
		public string Row { get; set; }

		/// <summary>テキストを取得または設定します。</summary>
		public string Text { get; set; }

		/// <summary>ツール ヒントのテキストを取得または設定します。</summary>
		public string ToolTipText { get; set; }

		/// <summary>有効かどうかを取得または設定します。null の場合は変更しません。</summary>
		public bool? Enabled { get; set; }

		/// <summary>表示するかどうかを取得または設定します。null の場合は変更しません。</summary>
		public bool? Visible { get; set; }

		/// <summary>最大長を取得または設定します。</summary>
		public int? MaxLength { get; set; }

		/// <summary>最大長をバイト数で数えるかどうかを取得または設定します。</summary>
		public bool? LengthAsByte { get; set; }

		/// <summary>最小の幅を取得または設定します。</summary>
		public int? MinimumWidth { get; set; }

		/// <summary>最小の高さを取得または設定します。</summary>
		public int? MinimumHeight { get; set; }

		/// <summary>
		/// リスト項目を取得または設定します。null を設定すると空のリストになります。
		/// </summary>
		public List<ResourceItem> Items
		{
			get { return _items; }
			set { _items = value ?? new List<ResourceItem>(); }
		}

		/// <summary>
		/// キーを比較します。メッセージ番号、ウィンドウ名、コントロール名、列、行の順です。
		/// </summary>
		/// <param name="other">比較するエンティティ</param>
		/// <returns>このエンティティが前なら負、同じキーなら 0、後なら正。</returns>
		public int CompareTo(ResourceEntity other)
		{
			if (other == null) return 1;

			int result = Nullable.Compare(this.No, other.No);
			if (result == 0) result = CompareName(this.Window, other.Window);
			if (result == 0) result = CompareName(this.Control, other.Control);
			if (result == 0) result = CompareName(this.Column, other.Column);
			if (result == 0) result = CompareName(this.Row, other.Row);
			return result;
		}

		int IComparable.CompareTo(object obj)
		{
			return this.CompareTo(obj as ResourceEntity);
		}

		private static int CompareName(string x, string y)
		{
			return StringComparer.OrdinalIgnoreCase.Compare(x ?? string.Empty, y ?? string.Empty);
		}
	}
}
