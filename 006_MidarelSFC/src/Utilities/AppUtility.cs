using System.Globalization;
using System.IO;

namespace Midarel.SFC.Utilities {
    using File = System.IO.File;

    /// <summary>
    /// Application paths of the tools.
    /// </summary>
    public static class AppUtility {
        /// <summary>
        /// Returns the localized file "&lt;name&gt;.xml" of the current UI culture: first
        /// "&lt;app&gt;\config\&lt;culture name&gt;\", then "&lt;app&gt;\config\&lt;language&gt;\"
        /// (for example "config\ja-JP\culture.xml", then "config\ja\culture.xml").
        /// </summary>
        /// <param name="name">file name without extension</param>
        /// <returns>the path of the first file found, or null when there is none</returns>
        public static string GetLocalizedPath(string name) {
            string config = Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath(), "config");
            CultureInfo culture = CultureInfo.CurrentUICulture;

            foreach (string folder in new[] { culture.Name, culture.TwoLetterISOLanguageName }) {
                if (string.IsNullOrEmpty(folder)) {
                    continue;
                }
                string path = Path.Combine(config, folder, name + ".xml");
                if (File.Exists(path)) {
                    return path;
                }
            }

            return null;
        }
    }
}
