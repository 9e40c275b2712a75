/*
 * Carries the caption text that EngineerOtherSheets raises through UpdateCaption; the text is set
 * only in the constructor.
 */
using System;
using Midarel.SFC.Models;

namespace Midarel.SFC.Sheets
{
    public class UpdateCaptionEventArgs : EventArgs
    {
        public string Caption
        {
            get;
            private set;
        }

        public UpdateCaptionEventArgs( string caption )
        {
            Caption = caption;
        }
    }
}
