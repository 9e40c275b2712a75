/*
 * Checks the timer-driven Marquee and TimerLabel by polling. WaitFor pumps the message loop until
 * a condition holds or 5 seconds pass, which lets the controls' timers tick on the test thread.
 * The marquee test reads each item's non-public Rectangle property by reflection to see the items
 * move up. The label test waits for two ticks and checks that the time shown is recent.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class TimedControlTests
	{
		private static bool WaitFor(Func<bool> condition)
		{
			// DoEvents lets WinForms timers fire, since they tick through this thread's message
			// loop, and Sleep keeps the loop from spinning. The condition is checked once more at
			// the end, so after a timeout the caller's assert fails instead of hanging.
			var watch = Stopwatch.StartNew();
			while (!condition() && watch.ElapsedMilliseconds < 5000)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			return condition();
		}

		[Fact]
		public void MarqueeScrollsItsItemsUpward()
		{
			// Rectangle is non-public, so the test depends on its name and its RectangleF type.
			PropertyInfo rectangle = typeof(MarqueeItem).GetProperty("Rectangle", BindingFlags.Instance | BindingFlags.NonPublic);
			using (var marquee = new Marquee { Size = new Size(200, 100), ScrollInterval = 10 })
			{
				marquee.Items.Add("Line one");
				marquee.Items.Add("Line two");
				// top(i) returns the Y of item i's rectangle.
				Func<int, float> top = i => ((RectangleF)rectangle.GetValue(marquee.Items[i], null)).Y;

				// The first item starts just below the bottom edge, the second right under it.
				float start = top(0);
				Assert.True(top(1) > start);
				// A drop of at least 5 pixels shows that the items scrolled upward.
				Assert.True(WaitFor(() => top(0) <= start - 5));
				Assert.True(top(1) > top(0));
				// Scrolling is turned off before the marquee is disposed.
				marquee.ScrollEnabled = false;
			}
		}

		[Fact]
		public void TimerLabelShowsTheTimeOfEachTick()
		{
			using (var form = new Form { ShowInTaskbar = false })
			{
				var label = new TimerLabel { TimerInterval = 20 };
				form.Controls.Add(label);
				form.Show();

				label.TimerEnabled = true;
				try
				{
					// The value stays DateTime.MinValue until the first tick, so a different value
					// means one tick has happened.
					Assert.True(WaitFor(() => label.Value != DateTime.MinValue));
					DateTime first = label.Value;
					// A later value means a second tick has happened.
					Assert.True(WaitFor(() => label.Value > first));
					Assert.True((DateTime.Now - label.Value).TotalSeconds < 5);
					Assert.NotEqual(string.Empty, label.Text);
				}
				finally
				{
					// Stopping the timer in finally means a failed assert leaves no timer running.
					label.TimerEnabled = false;
				}
			}
		}
	}
}
