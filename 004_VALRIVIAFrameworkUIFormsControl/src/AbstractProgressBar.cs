/*
 * Progress bar that raises its own ValueChanged event each time a value is set through its Value
 * property.
 */
using System.Windows.Forms;
using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    [System.Drawing.ToolboxBitmap(typeof(System.Windows.Forms.ProgressBar))]
    public class AbstractProgressBar : ProgressBar, IControl
	{
		private EventHandler _onValueChanged;

		/// <summary>
		/// プログレスバーの値が変更されたときに発生するイベントです。
		/// </summary>
		public event EventHandler ValueChanged
		{
			add { this._onValueChanged += value; }
			remove { this._onValueChanged -= value; }
		}

		/// <summary>
		/// プログレスバーの値が変更されたときに発生する処理
		/// </summary>
		protected virtual void OnValueChanged(EventArgs e)
		{
			if(this._onValueChanged != null)
				this._onValueChanged.Invoke(this, e);
		}

		/// <summary>
		/// プログレスバーの値を取得または設定します。
		/// </summary>
		public new int Value
		{
			get { return base.Value; }
			// Hides ProgressBar.Value, so only assignments made through this type raise
			// ValueChanged. The event fires after the base accepts the value, even when the value
			// is unchanged.
			set 
			{ 
				base.Value = value; 
				this.OnValueChanged(EventArgs.Empty); 
			}
		}
	}
}
