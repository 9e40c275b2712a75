/*
 * Checks how EngineerFileProjectModel creates, saves, loads and imports a project, with a
 * temporary folder for each test instance. Messages builds a MessageManager from three resources,
 * so the texts in a project can be traced back to them. WriteSettings writes a settings file
 * through SettingManager for the import tests. Both helpers are internal, and
 * EngineerFileManagerTests uses them too.
 */
using System;
using System.IO;
using System.Linq;
using Midarel;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.Models;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The engineer-file tool's project (jobs E1 to E5) through EngineerFileProjectModel.
	/// </summary>
	public class EngineerFileProjectTests : IDisposable
	{
		/// <summary>
		/// xUnit makes a new instance for each test, so each test gets its own folder, which
		/// Dispose deletes.
		/// </summary>
		private readonly string _folder = Path.Combine(Path.GetTempPath(), "tools-project-" + Guid.NewGuid().ToString("N"));

		public EngineerFileProjectTests()
		{
			Directory.CreateDirectory(_folder);
		}

		public void Dispose()
		{
			Directory.Delete(_folder, true);
		}

		/// <summary>
		/// Messages as culture.xml gives them: object 2500+type, status ID2600+offset+no (the
		/// first status of OperationStatus follows Alarm's two and AlarmCode's one).
		/// </summary>
		internal static MessageManager Messages()
		{
			var resource = new ResourceCollection();
			resource.Add(new ResourceEntity(2501) { Text = "Alarm" });
			// 2600 plus an offset of 3 (Alarm's two statuses and AlarmCode's one) plus status 1
			// gives 2604, the first OperationStatus text.
			resource.Add(new ResourceEntity((int)MessageID.ID2600 + 4) { Text = "Stop" });
			resource.Add(new ResourceEntity((int)MessageID.NotSupportFunctionName) { Text = "Not supported" });
			return new MessageManager(null, resource);
		}

		/// <summary>Writes a settings file as the BACnet address conversion tool leaves it.</summary>
		internal static string WriteSettings(string folder, SystemTypes system, ServerTypes server)
		{
			var settings = new Settings(system) { CountryType = CountryTypes.NorthAmerica, ServerType = server };
			settings.BACnetSetting.DeviceInstanceNumber = DeviceInstanceNumberTypes.UserSetting;
			// Instance number 12 becomes the device number that EngineerFileManagerTests adds to
			// its base (1000 + 12 = 1012).
			settings.BACnetSetting.InstanceNumberSetting = 12;
			// A fresh name for each call lets several settings files share one folder.
			string path = Path.Combine(folder, "settings-" + Guid.NewGuid().ToString("N") + ".xml");
			new Midarel.SFC.Manager.SettingManager().Write(path, settings);
			return path;
		}

		[Fact]
		public void NewProjectIsWrittenThenSavedAndLoadedBack()
		{
			string path = Path.Combine(_folder, "site.xml");
			var project = new EngineerFileProjectModel();

			// Initialize writes the project file straight away, as the next assertion checks.
			project.Initialize(Messages(), path);

			Assert.True(File.Exists(path));
			Assert.Equal("site.xml", project.ProjectFileName);
			Assert.Equal("Alarm", project.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.Alarm).Text);
			Assert.Equal("Stop", project.ObjectStatuses.Settings.Single(s => s.ObjectType == EngineerFileObjectStatusType.OperationStatus && s.StatusNo == 1).Text);
			Assert.Equal("Not supported", project.Other.NoSupportText);
			Assert.Equal("EDE.csv", project.Common.EdeFileName);

			project.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.RoomTemperature).Use = true;
			project.Other.Author = "Site engineer";
			project.Other.CsvSeparator = EngineerFileSeparateCharType.Tab;
			project.Common.OutputCsvFilesDirectory = _folder;
			// The empty name saves to the path given to Initialize, as the load from that path
			// below shows.
			project.SaveFile("");

			var loaded = new EngineerFileProjectModel();
			loaded.LoadFile(path);

			Assert.Equal(path, loaded.FilePath);
			Assert.True(loaded.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.RoomTemperature).Use);
			// Alarm was never switched on, so it loads as unused.
			Assert.False(loaded.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.Alarm).Use);
			Assert.Equal("Site engineer", loaded.Other.Author);
			Assert.Equal(EngineerFileSeparateCharType.Tab, loaded.Other.CsvSeparator);
			// ScheduleCount was never set, so 150 is the default saved with the project.
			Assert.Equal(150, loaded.Other.ScheduleCount);
			Assert.Equal(_folder, loaded.Common.OutputCsvFilesDirectory);
			Assert.Equal(project.ObjectStatuses.Settings.Length, loaded.ObjectStatuses.Settings.Length);
			Assert.False(loaded.CanOutputCsv);
		}

		[Fact]
		public void AFileThatIsNoProjectLeavesTheOpenProjectAndItsPath()
		{
			string path = Path.Combine(_folder, "site.xml");
			var project = new EngineerFileProjectModel();
			project.Initialize(Messages(), path);
			string other = Path.Combine(_folder, "other.xml");
			File.WriteAllText(other, "<Settings />");

			// The file is valid XML but not a project, so LoadFile throws InvalidDataException.
			Assert.Throws<InvalidDataException>(() => project.LoadFile(other));

			// The failed load leaves both the path and the texts of the open project as they were.
			Assert.Equal(path, project.FilePath);
			Assert.Equal("Alarm", project.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.Alarm).Text);
		}

		[Fact]
		public void ImportTakesABACnetSettingsFileAndRefusesAnUnreadableOrForeignOne()
		{
			var common = new EngineerFileProjectModel().Common;
			// Common is initialized on its own here, without a project file.
			common.Initialize();

			common.ImportFilePath = WriteSettings(_folder, SystemTypes.BACnet, ServerTypes.Gateway);
			common.ImportSetting();
			Assert.Equal(12, common.BACnetSetting.BACnetSetting.InstanceNumberSetting);

			string broken = Path.Combine(_folder, "broken.xml");
			File.WriteAllText(broken, "not xml");
			common.ImportFilePath = broken;
			var unreadable = Assert.Throws<ReadSettingFileException>(() => common.ImportSetting());
			Assert.Equal(MessageID.LoadSettingFileFailed, unreadable.MessageID);
			// A failed import clears both the imported setting and the import path.
			Assert.Null(common.BACnetSetting);
			Assert.Equal(string.Empty, common.ImportFilePath);

			// North America needs the external gateway; a built-in BACnet server is Japan's.
			common.ImportFilePath = WriteSettings(_folder, SystemTypes.BACnet, ServerTypes.BACnet);
			var foreign = Assert.Throws<ReadSettingFileException>(() => common.ImportSetting());
			Assert.Equal(MessageID.InvalidBACnetAddressConvertionToolVersin, foreign.MessageID);
			Assert.Equal(string.Empty, common.ImportFilePath);

			common.ImportFilePath = WriteSettings(_folder, SystemTypes.WebBased, ServerTypes.Gateway);
			// A settings file for a system type other than BACnet is refused as well.
			Assert.Throws<ReadSettingFileException>(() => common.ImportSetting());
		}
	}
}
