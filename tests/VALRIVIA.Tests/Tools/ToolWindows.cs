using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// What the tools' window tests share: the tools' own culture.xml beside the tests (where the
	/// windows look for it), finding items and controls by name, and answering a modal window.
	/// </summary>
	internal static class ToolWindows
	{
		private static string ConfigFolder
		{
			get { return Path.Combine(AppUtils.GetAppPath(), "config"); }
		}

		/// <summary>A file of the repository, from the test output folder (tests/VALRIVIA.Tests/bin/Debug).</summary>
		internal static string Repository(string path)
		{
			return Path.GetFullPath(Path.Combine(AppUtils.GetAppPath(), "..", "..", "..", "..", path));
		}

		/// <summary>Puts the tools' config/culture.xml into the config folder of the tests.</summary>
		internal static void InstallCulture()
		{
			Directory.CreateDirectory(ConfigFolder);
			File.Copy(Repository("006_MidarelSFC/src/config/culture.xml"), Path.Combine(ConfigFolder, "culture.xml"), true);
		}

		internal static void RemoveCulture()
		{
			Directory.Delete(ConfigFolder, true);
		}

		/// <summary>Puts the model list the tools ship where the model editor reads and saves it.</summary>
		internal static void InstallModelList()
		{
			string modelList = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Model"));
			Directory.CreateDirectory(Path.GetDirectoryName(modelList));
			File.Copy(Path.Combine(AppUtils.GetAppPath(), "Data", "Tools", "Model.xml"), modelList, true);
		}

		/// <summary>The strings a message box holds (its text among them), as Mono's box keeps them in fields.</summary>
		internal static IEnumerable<string> Texts(Form box)
		{
			return box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public)
				.Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(box));
		}

		/// <summary>The menu or tool item of that name on the window's strips.</summary>
		internal static ToolStripItem Item(Form window, string name)
		{
			return window.Controls.OfType<ToolStrip>().SelectMany(s => Items(s.Items)).Single(i => i.Name == name);
		}

		private static IEnumerable<ToolStripItem> Items(ToolStripItemCollection items)
		{
			foreach (ToolStripItem item in items)
			{
				yield return item;
				var dropDown = item as ToolStripDropDownItem;
				if (dropDown != null)
				{
					foreach (ToolStripItem child in Items(dropDown.DropDownItems))
					{
						yield return child;
					}
				}
			}
		}

		internal static T Control<T>(Form window, string name) where T : Control
		{
			return (T)window.Controls.Find(name, true).Single();
		}

		/// <summary>Raises a protected event method of a control, as the control does itself.</summary>
		internal static void Raise(object target, Type owner, string method, EventArgs e)
		{
			owner.GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(target, new object[] { e });
		}

		/// <summary>
		/// Runs <paramref name="action"/>, and answers the modal window it opens (a message box or a
		/// dialog) with <paramref name="answer"/>; returns the window that was answered.
		/// </summary>
		internal static Form Answer(Action action, Action<Form> answer)
		{
			Form answered = null;
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					Form modal = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
					if (modal == null)
					{
						return;
					}
					timer.Stop();
					answered = modal;
					answer(modal);
				};
				timer.Start();
				action();
			}
			return answered;
		}
	}
}
