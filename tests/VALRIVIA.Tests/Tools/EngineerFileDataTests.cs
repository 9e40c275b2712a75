using System;
using System.IO;
using System.Linq;
using System.Resources;
using Midarel;
using Midarel.Entity;
using Midarel.Manager;
using Midarel.SFC;
using Midarel.SFC.Manager;
using Midarel.SFC.Models;
using Midarel.SFC.Sheets;
using Midarel.SFC.UI.Forms.Control;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Serialization;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using Xunit;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The engineer-file tool on the data it ships (culture.xml, correspondence models, BMS list,
	/// templates) and the example setting file of the tests (Tools/Data/settings-bacnet.xml, as the
	/// BACnet address conversion tool writes it): jobs E5, E8 and E6 as the main window runs them.
	/// </summary>
	[Collection("WinForms")]
	public class EngineerFileDataTests : IDisposable
	{
		private readonly string _folder = Path.Combine(Path.GetTempPath(), "tools-data-" + Guid.NewGuid().ToString("N"));

		public EngineerFileDataTests()
		{
			Directory.CreateDirectory(_folder);
		}

		public void Dispose()
		{
			Directory.Delete(_folder, true);
		}

		/// <summary>A new project with the messages of the tools' culture.xml, every object used, the example setting file imported.</summary>
		private EngineerFileProjectModel Project()
		{
			var culture = new XmlFileSerializer<CultureEntity>().Deserialize(ToolWindows.Repository("006_MidarelSFC/src/config/culture.xml"));
			var project = new EngineerFileProjectModel();
			project.Initialize(new MessageManager(null, culture.MessageResource), Path.Combine(_folder, "site.xml"));
			foreach (var item in project.Objects.Settings)
			{
				item.Use = true;
			}
			project.Common.ImportFilePath = ToolWindows.Repository("tests/VALRIVIA.Tests/Tools/Data/settings-bacnet.xml");
			project.Common.ImportSetting();
			project.Common.OutputCsvFilesDirectory = _folder;
			return project;
		}

		private static string[] Lines(EngineerFileManager manager, string key)
		{
			return manager.Results.Where(r => r.Key == key).Select(r => string.Join(";", r.Items)).ToArray();
		}

		[Fact]
		public void TheSystemModelOfTheSettingFileGivesTheFourFilesOutsideJapan()
		{
			var manager = new EngineerFileManager();
			// No template given: the settings' system model names it (correspondence models, BMS list).
			manager.Initialize(Project(), null);
			manager.CreateData();

			string[] ede = Lines(manager, "EdeFileName");
			Assert.Equal("PROJECT_NAME;site.xml", ede[1]);
			Assert.Equal("DEV_0001200;1200;North building;8;1200;BACnet device", ede[7]);
			// Each of the three indoor units gets its six objects, numbered by its address.
			Assert.Equal(7 + 1 + 3 * 6, ede.Length);
			Assert.Contains("IU_2_OnOffCommand;1200;Office 1 Operation status control;4;513;Operation status control;;;;Y;Y;;;2;;1", ede);
			Assert.Contains("IU_3_RoomTemp;1200;Office 2 Room temperature;0;774;Room temperature;;;;N;Y;;;;64;1", ede);
			Assert.Equal(new[] { "#State Text Reference", "# Reference Number;Text 1;Text 2;Text 3;Text 4;Text 5", "1;Normal;Alarm", "2;Stop;Run", "3;Heat;Cool;Fan;Dry;Auto" },
				Lines(manager, "StateTextsFileName"));
			Assert.Contains("64;degrees-Fahrenheit", Lines(manager, "UnitsFileName"));
			Assert.Contains("14;multi-state-output", Lines(manager, "ObjectTypeFileName"));

			// The result tab shows the header lines as its column headers and the rest as rows.
			var resources = new ResourceManager("Midarel.SFC.Properties.Resources", typeof(ModelSheet).Assembly);
			using (var sheet = new ModelSheet { SheetKey = "EdeFileName" })
			{
				sheet.LoadDesign((byte[])resources.GetObject("EngineerFileResultSheet"));
				new EngineerResultSheets(new[] { sheet }, new MessageManager()).SetValue(manager.Results);
				Assert.Equal(7, sheet.ColumnHeaders.MaxRows);
				Assert.Equal("site.xml", sheet.ColumnHeaders[1, 1].Caption);
				Assert.Equal("# keyname", sheet.ColumnHeaders[0, 6].Caption);
				Assert.Equal(ede.Length - 7, sheet.MaxRows);
				Assert.Equal("DEV_0001200", sheet.GetText(0, 0));
			}

			manager.Output();

			Assert.Equal(new[] { "EDE.csv", "ObjTypes.csv", "StateTexts.csv", "Units.csv", "site.xml" },
				Directory.GetFiles(_folder).Select(Path.GetFileName).OrderBy(n => n, StringComparer.Ordinal));
			Assert.Equal("2;Stop;Run", File.ReadAllLines(Path.Combine(_folder, "StateTexts.csv"))[3]);
		}

		[Fact]
		public void TheJapanSystemModelGivesTheIeiejFile()
		{
			string correspondence = Path.Combine(AppUtils.GetAppPath(), "Data", "Tools", "CorrespondenceModel_Japan.xml");
			string bms = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("System"));
			var model = new SystemModelDefaultManager(correspondence, bms).GetSystemModelDefault(SystemTypes.BACnet, 1);
			var project = Project();
			project.Common.IeiejFileName = "ieiej.csv";
			var manager = new EngineerFileManager();
			manager.Initialize(project, new TemplateManager().Load(model.GetTemplateFullPath()));
			manager.CreateData();
			manager.Output();

			string[] lines = File.ReadAllLines(Path.Combine(_folder, "ieiej.csv"));
			Assert.Equal("Object name,Object type,Instance,Text 1,Text 2", lines[0]);
			Assert.Equal("Lobby-Operation status control,BO,257,Stop,Run", lines[1]);
			Assert.Equal("Office 2-Alarm code,AI,775,Alarm code,", lines[12]);
			// One line per schedule of the project (150 by default), numbered from 1.
			Assert.Equal("Schedule-150,SCH,150", lines.Last());
			Assert.Equal(1 + 5 * 3 + 150, lines.Length);
		}
	}
}
