// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinEditors), written from the callers in part 006.
namespace Infragistics.Win.UltraWinEditors
{
	using System;
	using System.ComponentModel;
	using System.Globalization;
	using System.Windows.Forms;
	using Infragistics.Win.UltraWinMaskedEdit;

	/// <summary>
	/// A number editor with a range. The grid views keep it hidden and hand it to grid columns and cells as
	/// their editor component: the cells then take only numbers within <see cref="MinValue"/>..<see cref="MaxValue"/>.
	/// Shown on its own, it is a spin box.
	/// </summary>
	public class UltraNumericEditor : Control, ISupportInitialize
	{
		private readonly NumericUpDown spin = new NumericUpDown { Dock = DockStyle.Fill };

		private object value;

		private object minValue;

		private object maxValue;

		private bool updating;

		public UltraNumericEditor()
		{
			this.spin.Minimum = decimal.MinValue;
			this.spin.Maximum = decimal.MaxValue;
			this.spin.ValueChanged += (s, e) =>
			{
				if (this.updating) return;
				this.value = this.IsDecimalMask ? (object)(double)this.spin.Value : (object)(int)this.spin.Value;
			};
			this.Controls.Add(this.spin);
		}

		/// <summary>
		/// The number, or null when <see cref="Nullable"/> allows none.
		/// </summary>
		public object Value
		{
			get { return this.value; }
			set
			{
				this.value = value;
				this.ShowValue();
			}
		}

		public object MinValue
		{
			get { return this.minValue; }
			set { this.minValue = value; this.ApplyRange(); }
		}

		public object MaxValue
		{
			get { return this.maxValue; }
			set { this.maxValue = value; this.ApplyRange(); }
		}

		public bool Nullable { get; set; }

		public string NullText { get; set; }

		/// <summary>
		/// Input mask: n for a digit, a dot for the decimal point.
		/// </summary>
		public string MaskInput { get; set; }

		public char PromptChar { get; set; } = '_';

		public MaskMode MaskClipMode { get; set; }

		public MaskMode MaskDisplayMode { get; set; }

		public object SpinIncrement
		{
			get { return this.spin.Increment; }
			set { this.spin.Increment = value == null ? 1 : Convert.ToDecimal(value, CultureInfo.InvariantCulture); }
		}

		public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }

		public AppearanceBase Appearance { get; set; }

		public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

		public TextRenderingMode TextRenderingMode { get; set; }

		public DefaultableBoolean UseFlatMode { get; set; }

		private bool IsDecimalMask => this.MaskInput != null && (this.MaskInput.Contains(".") || this.MaskInput.Contains("double"));

		public void BeginInit()
		{
		}

		public void EndInit()
		{
			this.ApplyRange();
		}

		private void ApplyRange()
		{
			this.updating = true;
			try
			{
				this.spin.Minimum = this.minValue == null ? decimal.MinValue : Convert.ToDecimal(this.minValue, CultureInfo.InvariantCulture);
				this.spin.Maximum = this.maxValue == null ? decimal.MaxValue : Math.Max(this.spin.Minimum, Convert.ToDecimal(this.maxValue, CultureInfo.InvariantCulture));
				this.spin.DecimalPlaces = this.IsDecimalMask ? 2 : 0;
			}
			finally
			{
				this.updating = false;
			}

			this.ShowValue();
		}

		private void ShowValue()
		{
			this.updating = true;
			try
			{
				if (this.value == null || this.value is DBNull)
				{
					this.spin.Text = this.NullText ?? string.Empty;
					return;
				}

				var number = Convert.ToDecimal(this.value, CultureInfo.InvariantCulture);
				this.spin.Value = Math.Min(this.spin.Maximum, Math.Max(this.spin.Minimum, number));
			}
			finally
			{
				this.updating = false;
			}
		}
	}
}
