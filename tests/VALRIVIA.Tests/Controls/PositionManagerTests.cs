/*
 * Checks that a BasicForm with SavePosition on writes its bounds to a settings file when it
 * closes. A new instance of the same form then opens with those bounds. Each test instance uses
 * its own temporary folder, and PositionManager.SetDefaultPath points the saved positions at a
 * file in that folder.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class PositionManagerTests : IDisposable
	{
		/// <summary>
		/// A new GUID for each test instance keeps runs from reading each other's settings file.
		/// </summary>
		private readonly string _folder = Path.Combine(Path.GetTempPath(), "ctl-position-" + Guid.NewGuid().ToString("N"));

		private class PositionForm : BasicForm
		{
			public PositionForm()
			{
				Name = "PositionForm";
				ShowInTaskbar = false;
				SavePosition = true;
				// With a Manual start position, the location comes from these bounds or from the
				// saved file rather than being chosen at show time.
				StartPosition = FormStartPosition.Manual;
				Bounds = new Rectangle(10, 10, 300, 200);
			}
		}

		public PositionManagerTests()
		{
			Directory.CreateDirectory(_folder);
		}

		public void Dispose()
		{
			Directory.Delete(_folder, true);
		}

		[Fact]
		public void AFormReopensWithTheBoundsItClosedWith()
		{
			string path = Path.Combine(_folder, "app.setting");
			// The path is set before either form exists, so both forms below use it.
			PositionManager.SetDefaultPath(path);

			using (var form = new PositionForm())
			{
				form.Show();
				// These bounds differ from the constructor's 10,10,300,200, so the reopened form
				// can only match them if they were saved.
				form.Bounds = new Rectangle(40, 60, 420, 310);
				form.Close();
			}
			Assert.True(File.Exists(path));

			using (var form = new PositionForm())
			{
				form.Show();
				Assert.Equal(new Point(40, 60), form.Location);
				Assert.Equal(new Size(420, 310), form.Size);
			}
		}
	}
}
