using System;
using System.Windows.Forms;
using Midarel.SFC.Extensions;
using Midarel.SFC.Properties;
using Midarel.SFC.Sheets;

namespace Midarel.SFC
{
    /// <summary>
    /// プロジェクト設定ウィンドウ: the objects to output, their names, the status texts and the
    /// other settings of the project, one sheet each.
    /// </summary>
    public partial class EngineerFileSettingWindow : EngineerFileBaseWindow
    {
        /// <summary>The sheets in the order of the tabs.</summary>
        private AbstractEngineerSheets[] _sheets;

        /// <summary>Whether the settings were saved into the project.</summary>
        [System.ComponentModel.Browsable(false)]
        public bool IsUpdated { get; private set; }

        public EngineerFileSettingWindow()
            : base()
        {
            this.InitializeComponent();
            this.ObjectUsageSheet.LoadDesign(Resources.EngineerObjectUsageSheet);
            this.ObjectNameSheet.LoadDesign(Resources.EngineerObjectNameSheet);
            this.ObjectStatusSheet.LoadDesign(Resources.EngineerObjectStatusSheet);
            this.OtherSheet.LoadDesign(Resources.EngineerOtherSheet);
        }

        protected override void Initialize()
        {
            base.Initialize();

            var otherSheets = new EngineerOtherSheets(this.OtherSheet, this.MessageManager, Project);
            otherSheets.UpdateCaption += (s, e) => { this.CaptionLabel.Text = e.Caption; };
            this._sheets = new AbstractEngineerSheets[]
            {
                new EngineerObjectUsageSheets(this.ObjectUsageSheet, this.MessageManager, Project),
                new EngineerObjectNameSheets(this.ObjectNameSheet, this.MessageManager, Project),
                new EngineerObjectStatusSheets(this.ObjectStatusSheet, this.MessageManager, Project),
                otherSheets
            };
            this._sheets.Iterate(s => s.SetValue());

            this.DefaultButton.Click += this.DefaultButton_Click;
            this.SaveButton.Click += this.SaveButton_Click;
        }

        private void DefaultButton_Click(object sender, EventArgs e)
        {
            // Only the sheet of the selected tab goes back to its defaults.
            TryAction(() => this._sheets[this.SettingTabControl.SelectedIndex].SetDefault());
        }

        private void SaveButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Every sheet is checked before any is saved, so a refused text leaves the project
                // unchanged; the tab of the refused sheet is brought to the front.
                for (int i = 0; i < this._sheets.Length; i++)
                {
                    try
                    {
                        this._sheets[i].Validate();
                    }
                    catch (ApplicationException)
                    {
                        this.SettingTabControl.SelectedIndex = i;
                        throw;
                    }
                }

                this._sheets.Iterate(s => s.Save());
                this.IsUpdated = true;
                this.DialogResult = DialogResult.OK;
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }
    }
}
