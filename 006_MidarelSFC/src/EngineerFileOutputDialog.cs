using System;
using System.Windows.Forms;
using Midarel.SFC.Extensions;

namespace Midarel.SFC
{
    /// <summary>
    /// CSV出力ダイアログ: the output folder and the file names of the project, then the files.
    /// </summary>
    public partial class EngineerFileOutputDialog : EngineerFileBaseWindow
    {
        public EngineerFileOutputDialog()
            : base()
        {
            this.InitializeComponent();
        }

        protected override void Initialize()
        {
            base.Initialize();

            // Japan writes the one Ieiej file, every other country the four files of the result
            // tabs of the main window.
            var isJapan = CurrentCountry.IsJapan();
            new Control[] { this.IeiejFileNameLabel, this.IeiejFileNameTextBox }.Iterate(c => c.Visible = isJapan);
            new Control[] { this.EdeFileNameLabel, this.EdeFileNameTextBox, this.StateTextsFileNameLabel, this.StateTextsFileNameTextBox,
                this.UnitsFileNameLabel, this.UnitsFileNameTextBox, this.ObjectTypeFileNameLabel, this.ObjectTypeFileNameTextBox }.Iterate(c => c.Visible = !isJapan);

            // A project without an output folder starts in the project's own folder.
            var common = Project.Common;
            this.OutputDirectoryTextBox.Text = string.IsNullOrEmpty(common.OutputCsvFilesDirectory) ? Project.ProjectFileDirectory : common.OutputCsvFilesDirectory;
            this.IeiejFileNameTextBox.Text = common.IeiejFileName;
            this.EdeFileNameTextBox.Text = common.EdeFileName;
            this.StateTextsFileNameTextBox.Text = common.StateTextsFileName;
            this.UnitsFileNameTextBox.Text = common.UnitsFileName;
            this.ObjectTypeFileNameTextBox.Text = common.ObjectTypeFileName;

            this.OutputDirectoryButton.Click += this.OutputDirectoryButton_Click;
            this.OutputButton.Click += this.OutputButton_Click;
        }

        private void OutputDirectoryButton_Click(object sender, EventArgs e)
        {
            TryAction(() =>
            {
                using (var dialog = new FolderBrowserDialog())
                {
                    dialog.SelectedPath = this.OutputDirectoryTextBox.Text;
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                    {
                        this.OutputDirectoryTextBox.Text = dialog.SelectedPath;
                    }
                }
            });
        }

        private void OutputButton_Click(object sender, EventArgs e)
        {
            // The names go into the project first, because the output templates name the project
            // property that holds each file name. A failure is shown and the dialog stays open.
            TryAction(() =>
            {
                var common = Project.Common;
                common.OutputCsvFilesDirectory = this.OutputDirectoryTextBox.Text;
                common.IeiejFileName = this.IeiejFileNameTextBox.Text;
                common.EdeFileName = this.EdeFileNameTextBox.Text;
                common.StateTextsFileName = this.StateTextsFileNameTextBox.Text;
                common.UnitsFileName = this.UnitsFileNameTextBox.Text;
                common.ObjectTypeFileName = this.ObjectTypeFileNameTextBox.Text;

                FileManager.Output();

                this.DialogResult = DialogResult.OK;
            });
        }
    }
}
