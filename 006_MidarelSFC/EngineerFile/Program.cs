using System;
using System.Windows.Forms;

namespace Midarel.SFC
{
    /// <summary>
    /// 施工データファイル作成ツールの起動
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// The window loads its texts (config\culture.xml), the country and everything else by
        /// itself when it is shown.
        /// </summary>
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new EngineerFileMainWindow());
        }
    }
}
