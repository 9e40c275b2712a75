/*
 * Lets a control bind a property to the data-source member of the same name, with formatting
 * turned off.
 */
using System.Windows.Forms;
namespace Midarel.SFC.Extensions {
	public static class ControlBindingsCollectionExtensions {
		public static void Add(this ControlBindingsCollection self, string propertyName, object dataSource, DataSourceUpdateMode updateMode = DataSourceUpdateMode.OnPropertyChanged) {
			self.Add(propertyName, dataSource, propertyName, false, updateMode);
		}
	}
}
