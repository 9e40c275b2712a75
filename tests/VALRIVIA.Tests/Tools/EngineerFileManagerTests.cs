using System;
using System.IO;
using System.Linq;
using System.Text;
using Midarel;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.Manager;
using Midarel.SFC.Models;
using Xunit;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The CSV results built from a settings file and a template (job E8) and the CSV files written
	/// from them (job E6), through EngineerFileManager.
	/// </summary>
	public class EngineerFileManagerTests : IDisposable
	{
		private readonly string _folder = Path.Combine(Path.GetTempPath(), "tools-engineer-" + Guid.NewGuid().ToString("N"));

		public EngineerFileManagerTests()
		{
			Directory.CreateDirectory(_folder);
		}

		public void Dispose()
		{
			Directory.Delete(_folder, true);
		}

		private static FormatEntity Format(FormatAreas area, string column, string value, params string[] subValues)
		{
			var format = new FormatEntity(area, column) { Value = value };
			format.SubValue.AddRange(subValues);
			return format;
		}

		/// <summary>
		/// An EDE template: one header line, an Alarm object line (name, object ID, device-based
		/// number), an AlarmCode line, a state-text line that needs a fire-alarm input, and two
		/// constant lines.
		/// </summary>
		private static TemplateCollection Templates()
		{
			var create = new TemplateEntity { SourceType = "CreateEngineerFile", FileName = "EdeFileName", Separator = ";" };
			create.Items.Add(Format(FormatAreas.Header, null, "1"));
			create.Items.Add(Format(FormatAreas.Header, "0", "ConstSubValue,*ReplaceProperty", "#Engineering-Data-Exchange;{0}", "ImportOther,Author"));
			create.Items.Add(Format(FormatAreas.Body, null, "4"));
			create.Items.Add(Format(FormatAreas.Body, "0", "Alarm,Common"));
			create.Items.Add(Format(FormatAreas.Field, "0", "5"));
			create.Items.Add(Format(FormatAreas.Item, "0_0", "ObjectName,-", "ImportObjectName,Alarm", "Const,01"));
			create.Items.Add(Format(FormatAreas.Item, "0_1", "ObjectID,2,1", "Const,3"));
			create.Items.Add(Format(FormatAreas.Item, "0_2", "AddDeviceNo,1000"));
			foreach (var item in new[] { "0_3,ScheduleCount", "0_4,CalendarCount" }.Select(x => x.Split(',')))
			{
				var select = Format(FormatAreas.Item, item[0], "PropertyBehavior,ImportOther," + item[1], "none", "one");
				select.Behavior = "SelectIndex";
				create.Items.Add(select);
			}
			create.Items.Add(Format(FormatAreas.Body, "1", "AlarmCode,Common"));
			create.Items.Add(Format(FormatAreas.Field, "1", "1"));
			create.Items.Add(Format(FormatAreas.Item, "1_0", "Const,code"));
			create.Items.Add(Format(FormatAreas.Body, "2", "Const,StateText,*HasFireAlarm", "FireAlarmStatus"));
			create.Items.Add(Format(FormatAreas.Field, "2", "1"));
			create.Items.Add(Format(FormatAreas.Item, "2_0", "Const,fire"));
			create.Items.Add(Format(FormatAreas.Body, "3", "Const,Const"));
			create.Items.Add(Format(FormatAreas.Field, "3", "ConstSubValues", "a;b", "c;d"));

			var output = new TemplateEntity { SourceType = "OutputEngineerFile", FileName = "EdeFileName", Charset = "utf-8" };
			output.Items.Add(Format(FormatAreas.Value, null, "ConstSubValue", ","));

			var templates = new TemplateCollection();
			templates.Items.Add(create);
			templates.Items.Add(output);
			return templates;
		}

		private EngineerFileProjectModel Project()
		{
			var project = new EngineerFileProjectModel();
			project.Initialize(EngineerFileProjectTests.Messages(), Path.Combine(_folder, "site.xml"));
			project.Objects.Settings.Single(o => o.Type == EngineerFileObjectType.Alarm).Use = true;
			project.Other.Author = "Site engineer";
			project.Other.ScheduleCount = 1;
			project.Other.CalendarCount = -1;
			project.Common.ImportFilePath = EngineerFileProjectTests.WriteSettings(_folder, SystemTypes.BACnet, ServerTypes.Gateway);
			project.Common.ImportSetting();
			return project;
		}

		[Fact]
		public void ResultsComeFromTheTemplateTheSettingsAndTheProject()
		{
			var manager = new EngineerFileManager();
			manager.Initialize(Project(), Templates());

			manager.CreateData();

			var results = manager.Results;
			Assert.All(results, r => Assert.Equal("EdeFileName", r.Key));
			var header = results.Single(r => r.Type == EngineerFileResultType.Header);
			Assert.Equal(new[] { "#Engineering-Data-Exchange", "Site engineer" }, header.Items);

			var data = results.Where(r => r.Type == EngineerFileResultType.Data).Select(r => string.Join("|", r.Items)).ToArray();
			// Alarm is used: its name joins the project text and the constant; the object ID puts
			// the type above bit 22 and the device above bit 8; the device number is the instance
			// number set in the settings file (12). AlarmCode is not used, and the state text needs
			// a fire-alarm input that the settings do not have. SelectIndex picks the sub-value that
			// the project value numbers and keeps a number outside them.
			Assert.Equal(new[] { "Alarm-01|" + ((2 << 22) + (3 << 8) + 1) + "|1012|one|-1", "a|b", "c|d" }, data);
		}

		[Fact]
		public void OutputWritesTheResultsOfEachFileWithTheTemplateSeparator()
		{
			var project = Project();
			var manager = new EngineerFileManager();
			manager.Initialize(project, Templates());
			manager.CreateData();
			project.Common.OutputCsvFilesDirectory = _folder;
			project.Common.EdeFileName = "site-ede.csv";

			manager.Output();

			byte[] bytes = File.ReadAllBytes(Path.Combine(_folder, "site-ede.csv"));
			// UTF-8 without a byte order mark.
			Assert.NotEqual(0xEF, bytes[0]);
			string[] lines = Encoding.UTF8.GetString(bytes).Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
			Assert.Equal("#Engineering-Data-Exchange,Site engineer", lines[0]);
			Assert.Equal("a,b", lines[2]);
			Assert.Equal(4, lines.Length);
		}
	}
}
