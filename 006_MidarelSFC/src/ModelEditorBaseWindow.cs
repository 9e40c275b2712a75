/*
 * A WinForms base window that adds a designer-hidden equipment collection and a helper that runs
 * work under a wait cursor. The helper can disable the form while the action runs, routes failures
 * to ShowException unless asked to rethrow, and always restores the cursor.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using System.Xml.Serialization;
using GrapeCity.Win.ElTabelleSheet;
using Midarel.Entity;
using Midarel.SFC.UI;
using Workspace = Midarel.Entity.Workspace;


namespace Midarel.SFC
{
    public class ModelEditorBaseWindow : BaseWindow
    {
        private IContainer components;

        [Browsable(false)]
        public EquipmentCollection Equipments { get; set; }

        public ModelEditorBaseWindow()
        {
            InitializeComponent();
        }

        protected void WaitingAction(Action action, bool disableForm = true, bool throwException = false)
        {
            var cursor = Cursor.Current;
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                Enabled = !disableForm;
                action();
            }
            catch (Exception ex)
            {
                // A bare throw keeps the original stack trace when the caller wants to handle the
                // error itself.
                if (throwException) throw;
                else ShowException(ex);
            }
            finally
            {
                Cursor.Current = cursor;
                // The form is re-enabled in every case, even if it was disabled before the call.
                Enabled = true;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            SuspendLayout();
            ClientSize = new Size(384, 262);
            Name = "ModelEditorBaseWindow";
            ResumeLayout(false);
        }
    }
}
