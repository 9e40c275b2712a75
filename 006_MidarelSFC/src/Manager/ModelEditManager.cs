/*
 * Loads and saves the equipment collection as an XML file. By default the file is at the path
 * named by the Model app setting under the application directory.
 */
using VALRIVIA.Framework.Serialization;
using System;
using System.IO;
using System.Text;
using Midarel.Entity;
namespace Midarel.SFC.Manager {
	public class ModelEditManager {
		private string DefaultPath {
			get {
				return Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath(), VALRIVIA.Framework.Util.AppUtils.GetAppSetting("Model"));
			}
		}
		public EquipmentCollection Read() {
			return this.Read(this.DefaultPath);
		}
		public EquipmentCollection Read(string path) {
			return new XmlFileSerializer<EquipmentCollection>().Deserialize(path);
		}
		public void Write(EquipmentCollection collection) {
			this.Write(collection, this.DefaultPath);
		}
		/// <summary>
		/// A null collection throws ApplicationException before the file is touched.
		/// </summary>
		public void Write(EquipmentCollection collection, string path) {
			if (collection == null) {
				throw new ApplicationException();
			}
			using (MemoryStream memoryStream = new MemoryStream()) {
				new XmlFileSerializer<EquipmentCollection>().Serialize(memoryStream, collection);
				// Rewinds the stream so the reader sees the XML just written.
				memoryStream.Seek(0L, SeekOrigin.Begin);
				StringBuilder stringBuilder = new StringBuilder();
				using (StreamReader streamReader = new StreamReader(memoryStream, Encoding.UTF8)) {
					while (!streamReader.EndOfStream) {
						string text = streamReader.ReadLine();
						// Every line carrying xsi:nil="true" is left out of the file, whatever
						// else is on that line.
						if (!text.Contains("xsi:nil=\"true\"")) {
							stringBuilder.AppendLine(text);
						}
					}
				}
				// Overwrites any existing file at path.
				using (StreamWriter streamWriter = new StreamWriter(path, false, Encoding.UTF8)) {
					streamWriter.Write(stringBuilder.ToString());
				}
			}
		}
	}
}
