using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// IP アドレスを 4 つのフィールドで入力するネットワークボックスです。
	/// </summary>
	/// <remarks>
	/// Text joins the four fields with dots, so "..." stands for four empty fields.
	/// </remarks>
	[ToolboxBitmap(typeof(TextBox))]
	[DefaultEvent("FieldChanged")]
	public class NetworkBox : UserControl, IControl
	{
		#region フィールド

		private const int FieldCount = 4;
		private const int FieldLength = 3;
		private const int FieldMaximum = 255;

		// Created before the base constructor runs, since it may already lay out or recolour.
		private readonly TextBox[] _fields = CreateFields();
		private bool _allowInternalTab;
		private bool _autoHeight = true;
		private bool _readOnly;
		private bool _settingText;
		private NetworkBoxFieldChangedEventHandler _fieldChanged;

		#endregion

		#region イベント

		/// <summary>
		/// ユーザーがフィールドの値を変更したときに発生します。
		/// </summary>
		public event NetworkBoxFieldChangedEventHandler FieldChanged
		{
			add { _fieldChanged += value; }
			remove { _fieldChanged -= value; }
		}

		#endregion

		#region プロパティ

		/// <summary>
		/// Tab キーでフィールド間を移動するかどうかを取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[DefaultValue(false)]
		public bool AllowInternalTab
		{
			get { return _allowInternalTab; }
			set
			{
				_allowInternalTab = value;
				// Without internal tabbing the fields are no tab stops, so Tab leaves the box and
				// the box itself takes the tab stop.
				foreach (TextBox box in _fields)
				{
					box.TabStop = value;
				}
			}
		}

		/// <summary>
		/// 高さをフォントに合わせて自動調整するかどうかを取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[DefaultValue(true)]
		public bool AutoHeight
		{
			get { return _autoHeight; }
			set
			{
				_autoHeight = value;
				if (value)
				{
					Height = PreferredFieldHeight;
				}
			}
		}

		/// <summary>
		/// 読み取り専用かどうかを取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[DefaultValue(false)]
		public bool ReadOnly
		{
			get { return _readOnly; }
			set
			{
				_readOnly = value;
				foreach (TextBox box in _fields)
				{
					box.ReadOnly = value;
				}
			}
		}

		/// <summary>
		/// ドット区切りのアドレス文字列を取得または設定します。
		/// </summary>
		[Browsable(true)]
		[EditorBrowsable(EditorBrowsableState.Always)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public override string Text
		{
			get
			{
				string[] values = new string[FieldCount];
				for (int i = 0; i < FieldCount; i++)
				{
					values[i] = _fields[i].Text;
				}
				return string.Join(".", values);
			}
			set
			{
				// Setting the text in code is no user edit, so FieldChanged stays silent and only
				// TextChanged is raised.
				string[] values = (value ?? string.Empty).Split('.');
				_settingText = true;
				try
				{
					for (int i = 0; i < FieldCount; i++)
					{
						_fields[i].Text = (i < values.Length) ? values[i].Trim() : string.Empty;
					}
				}
				finally
				{
					_settingText = false;
				}
				OnTextChanged(EventArgs.Empty);
			}
		}

		/// <summary>
		/// 境界線を含めた、フィールドに合う高さを取得します。
		/// </summary>
		private int PreferredFieldHeight
		{
			get
			{
				int border = 0;
				switch (BorderStyle)
				{
					case BorderStyle.Fixed3D:
						border = SystemInformation.Border3DSize.Height * 2;
						break;
					case BorderStyle.FixedSingle:
						border = SystemInformation.BorderSize.Height * 2;
						break;
				}
				return _fields[0].PreferredHeight + border + 2;
			}
		}

		#endregion

		#region コンストラクタ

		/// <summary>
		/// <see cref="NetworkBox"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		public NetworkBox()
		{
			SetStyle(ControlStyles.ResizeRedraw, true);
			foreach (TextBox box in _fields)
			{
				box.KeyPress += OnFieldKeyPress;
				box.KeyDown += OnFieldKeyDown;
				box.TextChanged += OnFieldTextChanged;
			}
			Controls.AddRange(_fields);
			BackColor = SystemColors.Window;
			BorderStyle = BorderStyle.Fixed3D;
			Size = new Size(128, PreferredFieldHeight);
		}

		/// <summary>
		/// 4 つのフィールドを作成します。
		/// </summary>
		private static TextBox[] CreateFields()
		{
			TextBox[] fields = new TextBox[FieldCount];
			for (int i = 0; i < FieldCount; i++)
			{
				TextBox box = new TextBox();
				box.BorderStyle = BorderStyle.None;
				box.TextAlign = HorizontalAlignment.Center;
				box.MaxLength = FieldLength;
				box.TabStop = false;
				box.Tag = i;
				fields[i] = box;
			}
			return fields;
		}

		#endregion

		#region オーバーライド

		/// <summary>
		/// フィールドとドットの位置を決めます。
		/// </summary>
		protected override void OnLayout(LayoutEventArgs e)
		{
			base.OnLayout(e);
			int dotWidth = DotWidth;
			int fieldWidth = Math.Max(0, (ClientSize.Width - dotWidth * (FieldCount - 1)) / FieldCount);
			int height = _fields[0].PreferredHeight;
			int top = Math.Max(0, (ClientSize.Height - height) / 2);
			for (int i = 0; i < FieldCount; i++)
			{
				_fields[i].SetBounds(i * (fieldWidth + dotWidth), top, fieldWidth, height);
			}
		}

		/// <summary>
		/// フィールドの間にドットを描画します。
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			Color color = Enabled ? ForeColor : SystemColors.GrayText;
			int dotWidth = DotWidth;
			for (int i = 0; i < FieldCount - 1; i++)
			{
				Rectangle bounds = new Rectangle(_fields[i].Right, _fields[i].Top, dotWidth, _fields[i].Height);
				TextRenderer.DrawText(e.Graphics, ".", Font, bounds, color,
					TextFormatFlags.HorizontalCenter | TextFormatFlags.Bottom | TextFormatFlags.NoPadding);
			}
		}

		/// <summary>
		/// 背景色をフィールドに反映します。
		/// </summary>
		protected override void OnBackColorChanged(EventArgs e)
		{
			base.OnBackColorChanged(e);
			foreach (TextBox box in _fields)
			{
				box.BackColor = BackColor;
			}
		}

		/// <summary>
		/// フォントの変更に合わせて高さを調整します。
		/// </summary>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);
			if (_autoHeight)
			{
				Height = PreferredFieldHeight;
			}
		}

		/// <summary>
		/// <see cref="AutoHeight"/> が true の場合は高さを固定します。
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			if (_autoHeight)
			{
				height = PreferredFieldHeight;
			}
			base.SetBoundsCore(x, y, width, height, specified);
		}

		/// <summary>
		/// ボックスがフォーカスを得たときは最初のフィールドへ移します。
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			MoveFocus(new NetworkBoxFocusEventArgs(0, Action.None, Direction.Forward, Selection.All));
		}

		#endregion

		#region フィールドのイベント

		private void OnFieldKeyPress(object sender, KeyPressEventArgs e)
		{
			TextBox box = (TextBox)sender;
			int index = (int)box.Tag;
			if (char.IsControl(e.KeyChar))
			{
				return;
			}
			// A dot or a space ends a filled field and moves on; any other non-digit is refused.
			if (e.KeyChar == '.' || e.KeyChar == ' ')
			{
				e.Handled = true;
				if (box.TextLength > 0 && box.SelectionLength == 0)
				{
					MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Next, Direction.Forward, Selection.All));
				}
			}
			else if (!char.IsDigit(e.KeyChar))
			{
				e.Handled = true;
			}
		}

		private void OnFieldKeyDown(object sender, KeyEventArgs e)
		{
			TextBox box = (TextBox)sender;
			int index = (int)box.Tag;
			bool atStart = box.SelectionStart == 0 && box.SelectionLength == 0;
			bool atEnd = box.SelectionStart == box.TextLength && box.SelectionLength == 0;
			switch (e.KeyCode)
			{
				case Keys.Left:
				case Keys.Back:
					if (atStart)
					{
						MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Next, Direction.Backward, Selection.End));
						e.Handled = true;
					}
					break;
				case Keys.Right:
					if (atEnd)
					{
						MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Next, Direction.Forward, Selection.Start));
						e.Handled = true;
					}
					break;
				case Keys.Home:
					MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Edge, Direction.Backward, Selection.Start));
					e.Handled = true;
					break;
				case Keys.End:
					MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Edge, Direction.Forward, Selection.End));
					e.Handled = true;
					break;
			}
		}

		private void OnFieldTextChanged(object sender, EventArgs e)
		{
			TextBox box = (TextBox)sender;
			int index = (int)box.Tag;
			int value;
			// A field holds 0 to 255; a larger number is cut back to 255.
			if (int.TryParse(box.Text, out value) && value > FieldMaximum)
			{
				box.Text = FieldMaximum.ToString();
				box.SelectAll();
				return;
			}
			if (_settingText)
			{
				return;
			}
			if (_fieldChanged != null)
			{
				_fieldChanged(this, new NetworkBoxFieldChangedEventArgs(index, box.Text));
			}
			OnTextChanged(EventArgs.Empty);
			// A full field typed to its end passes the cursor to the next one.
			if (box.Focused && box.TextLength == FieldLength && box.SelectionStart == FieldLength)
			{
				MoveFocus(new NetworkBoxFocusEventArgs(index, Action.Next, Direction.Forward, Selection.All));
			}
		}

		#endregion

		#region メソッド

		/// <summary>
		/// フィールドの間の区切りの幅を取得します。
		/// </summary>
		private int DotWidth
		{
			get { return TextRenderer.MeasureText(".", Font, Size.Empty, TextFormatFlags.NoPadding).Width + 2; }
		}

		/// <summary>
		/// フォーカス情報に従ってカーソルを移動します。
		/// </summary>
		private void MoveFocus(NetworkBoxFocusEventArgs e)
		{
			int index = e.FieldIndex;
			if ((e.Action & Action.Edge) != 0)
			{
				index = (e.Direction == Direction.Forward) ? FieldCount - 1 : 0;
			}
			else if ((e.Action & Action.Next) != 0)
			{
				index += (e.Direction == Direction.Forward) ? 1 : -1;
			}
			// Moving past the first or the last field keeps the cursor where it is.
			if (index < 0 || index >= FieldCount)
			{
				return;
			}
			TextBox box = _fields[index];
			box.Focus();
			switch (e.Selection)
			{
				case Selection.All:
					box.SelectAll();
					break;
				case Selection.Start:
					box.Select(0, 0);
					break;
				case Selection.End:
					box.Select(box.TextLength, 0);
					break;
			}
		}

		#endregion
	}
}
