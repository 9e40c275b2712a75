using System;
using System.Windows.Forms;

namespace Midarel.SFC
{
    /// <summary>
    /// 機種リスト編集ツールの起動
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// The window loads its texts (config\culture.xml) and reads the model list by
        /// itself when it is shown.
        /// </summary>
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new ModelEditorMainWindow());
        }
    }
}
