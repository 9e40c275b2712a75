using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.UI.Forms.Control;
using Midarel.SFC.Utility;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The model defaults that the grid views and checkers read (app setting CorrespondenceModel, the
	/// tools' list, with the BMS entries of 007's System.xml): the touch screen, the 128 touch
	/// screen and BACnet models of these tests are added to the list while a test class runs, and
	/// the list is put back afterwards, with the forms of the class's grid views closed.
	/// </summary>
	public sealed class GridsData : IDisposable
	{
		private readonly string path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("CorrespondenceModel"));
		private readonly string original;
		private static readonly List<Form> forms = new List<Form>();

		public GridsData()
		{
			this.original = File.ReadAllText(this.path);
			var document = XDocument.Parse(this.original);
			var models = document.Root.Element("CorrespondenceModels");
			models.Elements("CorrespondenceModel").Where(m => (string)m.Attribute("No") == "9").Remove();
			models.Add(Model("TouchScreen", "WebServer", "<AllowGroupingPulseChannel>true</AllowGroupingPulseChannel><AllowSettingGraph>true</AllowSettingGraph>"),
				Model("TouchScreen128", "TouchScreenTypeCT128", string.Empty),
				Model("BACnet", "Stbn10", "<RequiredCentralAddress>true</RequiredCentralAddress><AllowDeviceObjectNameSetting>true</AllowDeviceObjectNameSetting>"));
			this.Write(document.ToString());
		}

		/// <summary>
		/// Replaces the list in one step, so tests that read it meanwhile see the old or the new list.
		/// </summary>
		private void Write(string text)
		{
			var temporary = this.path + ".grids";
			File.WriteAllText(temporary, text);
			File.Replace(temporary, this.path, null);
		}

		private static XElement Model(string system, string server, string defaults)
		{
			return XElement.Parse($"<CorrespondenceModel SystemType=\"{system}\" No=\"9\"><ModelName>{system} (grids)</ModelName>"
				+ $"<TargetServerType>{server}</TargetServerType><Update>1</Update><DefaultSetting>{defaults}</DefaultSetting></CorrespondenceModel>");
		}

		public void Dispose()
		{
			this.Write(this.original);
			forms.ForEach(f => f.Dispose());
			forms.Clear();
		}

		/// <summary>
		/// A settings file of model 9 of the system, with its default server entries.
		/// </summary>
		public static Settings NewSettings(SystemTypes system, ServerTypes server)
		{
			var settings = new Settings(system) { ServerType = server, SystemModelNo = 9, CountryType = CountryTypes.Other };
			SettingUtility.InitializeServerSetting(settings);
			return settings;
		}

		/// <summary>
		/// Runs the input check of a checker of 006 by name. 007 holds checkers of the same full names
		/// (its sheet checkers), so the ones named twice are made here from 006's assembly.
		/// </summary>
		public static void InputCheck(string checker, params object[] arguments)
		{
			var type = typeof(AbstractGridView).Assembly.GetType("Midarel.SFC.Checker." + checker, true);
			try
			{
				type.GetMethod("InputCheck").Invoke(Activator.CreateInstance(type, arguments), null);
			}
			catch (TargetInvocationException e)
			{
				ExceptionDispatchInfo.Capture(e.InnerException).Throw();
			}
		}

		/// <summary>
		/// Puts the grid view on a form, initializes it with the settings and binds it, as the
		/// settings editor shows a tab.
		/// </summary>
		public static T Show<T>(T view, Settings settings, EquipmentEntity equipment = null) where T : AbstractGridView
		{
			var form = new Form { Name = "SettingWindow", ShowInTaskbar = false };
			forms.Add(form);
			form.Controls.Add(view);
			view.Initialize(new MessageManager(), new Parameter { EquipmentEntity = equipment }, settings);
			view.SetValue();
			form.Show();
			return view;
		}
	}
}
