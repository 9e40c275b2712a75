// Stand-in for the Infragistics grid (Infragistics.Win), written from the callers in part 006.
namespace Infragistics.Win
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// Font settings of an appearance; only the size is used.
	/// </summary>
	public class FontData
	{
		/// <summary>
		/// Font size in points; 0 keeps the control's font size.
		/// </summary>
		public float SizeInPoints { get; set; }
	}

	/// <summary>
	/// Colours and alignment of a grid element (cell, row, header, layout).
	/// Empty colours and default alignments mean "take the value of the next level up".
	/// </summary>
	public class AppearanceBase
	{
		private HAlign textHAlign;

		public Color BackColor { get; set; } = Color.Empty;

		public Color ForeColor { get; set; } = Color.Empty;

		/// <summary>
		/// Text colour of a disabled element.
		/// </summary>
		public Color ForeColorDisabled { get; set; } = Color.Empty;

		public Color BorderColor { get; set; } = Color.Empty;

		/// <summary>
		/// Opacity 0..255; stored only.
		/// </summary>
		public short AlphaLevel { get; set; }

		public Cursor Cursor { get; set; }

		public FontData FontData { get; } = new FontData();

		public HAlign TextHAlign
		{
			get { return this.textHAlign; }
			set { this.textHAlign = value; }
		}

		/// <summary>
		/// <see cref="TextHAlign"/> by name ("Left", "Center", "Right").
		/// </summary>
		public string TextHAlignAsString
		{
			get { return this.textHAlign.ToString(); }
			set { this.textHAlign = string.IsNullOrEmpty(value) ? HAlign.Default : (HAlign)Enum.Parse(typeof(HAlign), value, true); }
		}

		/// <summary>
		/// Vertical alignment by name ("Top", "Middle", "Bottom").
		/// </summary>
		public string TextVAlignAsString { get; set; }

		/// <summary>
		/// Copies the set values of this appearance over <paramref name="style"/>.
		/// </summary>
		internal void ApplyTo(DataGridViewCellStyle style, bool disabled)
		{
			if (!this.BackColor.IsEmpty) style.BackColor = this.BackColor;
			if (!this.ForeColor.IsEmpty) style.ForeColor = this.ForeColor;
			if (disabled && !this.ForeColorDisabled.IsEmpty && this.ForeColorDisabled != Color.Transparent) style.ForeColor = this.ForeColorDisabled;
			if (this.textHAlign != HAlign.Default)
			{
				var middle = !"Top".Equals(this.TextVAlignAsString, StringComparison.OrdinalIgnoreCase)
					&& !"Bottom".Equals(this.TextVAlignAsString, StringComparison.OrdinalIgnoreCase);
				style.Alignment = this.textHAlign == HAlign.Right ? (middle ? DataGridViewContentAlignment.MiddleRight : DataGridViewContentAlignment.TopRight)
					: this.textHAlign == HAlign.Center ? (middle ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.TopCenter)
					: (middle ? DataGridViewContentAlignment.MiddleLeft : DataGridViewContentAlignment.TopLeft);
			}
		}
	}

	/// <summary>
	/// An appearance object as the designers create it.
	/// </summary>
	public class Appearance : AppearanceBase
	{
	}
}
