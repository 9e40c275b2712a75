/*
 * DateTimeLabel that shows the current time on a timer. Each Elapsed event of a
 * System.Timers.Timer passes DateTime.Now to ValueChange, which sets Value on the UI thread.
 * TimerEnabled and TimerInterval expose the timer's Enabled and its Interval in milliseconds.
 */
using System;
using System.ComponentModel;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// DateTimeLabelコントロールにタイマー機能を実装
	/// </summary>
	public class TimerLabel : DateTimeLabel
	{
		private System.Timers.Timer _timer;
		private delegate void ValueChangeCallback(DateTime value);


        public TimerLabel()
        {
			this._timer = new System.Timers.Timer();
			// With no SynchronizingObject set, System.Timers.Timer raises Elapsed on a thread-pool
			// thread, so ValueChange has to marshal to the UI thread.
			this._timer.Elapsed += new System.Timers.ElapsedEventHandler(OnTimerElapsed);
        }

        /// <summary>
        /// イベントを発生させる必要があるかどうかを示す値を取得または設定します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("イベントを発生させる必要があるかどうかを示す値を取得または設定します。")
        ]
        public bool TimerEnabled
        {
            get{ return _timer.Enabled; }
            set{ _timer.Enabled = value; }
        }

		/// <summary>
		/// イベントの発生間隔を取得または設定します。
		/// </summary>
		[
        Category("フレームワーク拡張"),
		Description("イベントの発生間隔を取得または設定します。")
		]
		public double TimerInterval
		{
			get{ return _timer.Interval; }
			set{ _timer.Interval = value; }
		}

		private void OnTimerElapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			ValueChange(DateTime.Now);
		}


		private void ValueChange(DateTime value)
		{
			if (this.InvokeRequired)
			{
				ValueChangeCallback d = new ValueChangeCallback(ValueChange);
			    // Invoke reruns this method on the UI thread and blocks the timer thread until
			    // Value has been set there.
			    this.Invoke(d, new object[] { value });
			}
			else
			{
			    Value = value;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this._timer != null)
			{
				this._timer.Stop();
				// Stopping the timer and detaching the handler keep later ticks from reaching this
				// label once it is disposed.
				this._timer.Elapsed -= new System.Timers.ElapsedEventHandler(OnTimerElapsed);
				this._timer.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
