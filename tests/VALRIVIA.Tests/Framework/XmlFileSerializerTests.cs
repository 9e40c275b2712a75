/*
 * Reads back a CultureEntity written by XmlFileSerializer, once through a temporary file and once
 * from a hand-written XML stream. The file test fills in controls, combo items and a multi-line
 * message, and checks that each one comes back. This includes null for an unset nullable flag and
 * empty lists for resource groups that were never filled.
 */
using System.IO;
using System.Text;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Serialization;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class XmlFileSerializerTests
	{
		[Fact]
		public void CultureFileRoundTrip()
		{
			var culture = new CultureEntity { Name = "ja" };
			var combo = new ResourceEntity("MainForm", "ModeBox") { Text = "Mode", Enabled = false, MaxLength = 8 };
			combo.Items.Add(new ResourceItem("Cool", "cooling", 3));
			// An item created from its content alone is expected to read back with that content as
			// its value.
			combo.Items.Add(new ResourceItem("Heat"));
			culture.ControlResource.Add(combo);
			culture.MessageResource.Add(new ResourceEntity(101) { Text = "Line 1\nLine 2" });

			// A random temporary name keeps runs from colliding, and the finally block deletes the
			// file even when an assertion fails.
			string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
			try
			{
				new XmlFileSerializer<CultureEntity>().Serialize(path, culture);
				CultureEntity read = new XmlFileSerializer<CultureEntity>().Deserialize(path);

				Assert.Equal("ja", read.Name);
				Assert.Empty(read.StatusBarResource);
				ResourceEntity entity = read.ControlResource[0];
				Assert.Equal("ModeBox", entity.Control);
				Assert.False(entity.Enabled.Value);
				Assert.Null(entity.Visible);
				Assert.Equal(8, entity.MaxLength);
				// Item values keep their type, so the int 3 reads back as an int and not as text.
				Assert.Equal(3, entity.Items[0].Value);
				Assert.Equal("cooling", entity.Items[0].Description);
				Assert.Equal("Heat", entity.Items[1].Value);
				// The line break inside the message text must survive writing and reading the XML.
				Assert.Equal("Line 1\nLine 2", read.MessageResource[0].Text);
			}
			finally
			{
				File.Delete(path);
			}
		}

		[Fact]
		public void ReadsAHandWrittenFileFromAStream()
		{
			// Leaves out MessageResource entirely and gives the item value with no type marker.
			const string xml =
				"<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
				"<CultureEntity><Name>en</Name><ControlResource><ResourceEntity>" +
				"<Window>MainForm</Window><Control>LevelBox</Control>" +
				"<Items><ResourceItem><Content>High</Content><Value>21</Value></ResourceItem></Items>" +
				"</ResourceEntity></ControlResource></CultureEntity>";

			using (var stream = new MemoryStream(Encoding.UTF8.GetBytes(xml)))
			{
				CultureEntity culture = new XmlFileSerializer<CultureEntity>().Deserialize(stream);

				// A value without a type is read as its text, so it still converts to a number.
				Assert.Equal("21", culture.ControlResource[0].Items[0].Value);
				// A list that is missing from the XML still reads back as an empty collection, not
				// null.
				Assert.Empty(culture.MessageResource);
			}
		}
	}
}
