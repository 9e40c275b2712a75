using System;
using System.IO;
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Manager;
using VALRIVIA.Framework.Util;
using Xunit;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The model editor's save (job M10): backup of the model list, then the list written over it,
	/// through UpdateSettingFileManager and ModelEditManager on the app setting "Model".
	/// </summary>
	[Collection("WinForms")]
	public class ModelListTests
	{
		[Fact]
		public void SaveBacksUpTheModelListAndWritesItWithoutNilLines()
		{
			string path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Model"));
			string folder = Path.GetDirectoryName(path);
			if (Directory.Exists(folder))
			{
				Directory.Delete(folder, true);
			}
			Directory.CreateDirectory(folder);
			var equipment = new EquipmentEntity(60) { Customer = "J" };
			var outdoor = new OutdoorModel { No = 2, Name = "SMMS" };
			outdoor.Capacity.Add(new OutdoorCapacity { No = 10, Name = "MMY-STD" });
			equipment.Outdoor.Add(outdoor);
			// An indoor band leaves its nullable numbers empty, which the serializer writes as nil.
			var indoor = new IndoorModel { No = 1, Name = "4-way" };
			indoor.Capacity.Add(new IndoorCapacity { No = 10, Name = "MMU-STD" });
			equipment.Indoor.Add(indoor);
			var list = new EquipmentCollection();
			list.Items.Add(equipment);
			new ModelEditManager().Write(list);
			string before = File.ReadAllText(path);

			var read = new ModelEditManager().Read();
			read.Items[0].GetOutdoorModel(2, false).Capacity.Add(new OutdoorCapacity { No = 50001, Name = "USER-1" });
			new UpdateSettingFileManager().MakeBackupModelListFile();
			new UpdateSettingFileManager().MakeBackupModelListFile();
			new ModelEditManager().Write(read);

			string stamp = DateTime.Now.ToString("yyyyMMdd");
			Assert.Equal(before, File.ReadAllText(Path.Combine(folder, "model_backup_" + stamp + "_001.xml")));
			Assert.True(File.Exists(Path.Combine(folder, "model_backup_" + stamp + "_002.xml")));
			Assert.DoesNotContain("xsi:nil", before);
			var saved = new ModelEditManager().Read();
			Assert.Equal(new[] { "MMY-STD", "USER-1" }, saved.Items[0].GetOutdoorModel(2, false).Capacity.Select(c => c.Name));
		}
	}
}
