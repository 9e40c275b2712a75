/*
 * Lists the project's other settings as fixed property and value rows, one per Rows member, and
 * copies them back. SetValue reads each value from Settings by the member's name, tags the row
 * with its member, hides rows not offered for the current country and raises UpdateCaption for the
 * active row. EnteringCell raises that event again as the cursor moves. SetDefault, Validate and
 * Save walk the rows afterwards, and SetDefault and Save depend on the tags that SetValue set.
 */
using System;
using System.Linq;
using System.Reflection;
using VALRIVIA.Framework.Util;
using Midarel.SFC.Models;
using Midarel.SFC.UI.Forms.Control;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Extensions;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace Midarel.SFC.Sheets
{
    public class EngineerOtherSheets : AbstractEngineerSheets
    {
        public delegate void UpdateCaptionEventHandler(
            object sender, UpdateCaptionEventArgs e );

        /// <summary>
        /// Raised with the message text for the row the cursor is in, both on load and on each cell
        /// entry.
        /// </summary>
        public event UpdateCaptionEventHandler UpdateCaption;
        protected virtual void OnUpdateCaption( UpdateCaptionEventArgs e )
        {
            UpdateCaption?.Invoke( this , e );
        }

        private enum Columns
        {
            Propety,
            Value
        }

        /// <summary>
        /// Each member's value is its sheet row index. Its name must match a property of the
        /// settings model, because Save looks that property up by name.
        /// </summary>
        private enum Rows
        {
            HeaderPattern,
            NoSupportText,
            ScheduleCount,
            CalendarCount,
            HighLowLimitForAIO,
            DeviceNumberLength,
            DecimalPointForSetTemperature,
            CsvSeparator,
			Date,
			Author,
        }

        public EngineerFileOtherModel Settings
        {
            get;
            private set;
        }

        public EngineerOtherSheets( ModelSheet sheet,  MessageManager message, EngineerFileProjectModel project )
            : base( sheet, message )
        {
            Settings = project.Other;

            // The caption handler is attached only when a sheet was supplied.
            if ( base.BaseSheet != null )
            {
                base.BaseSheet.EnteringCell += new GrapeCity.Win.ElTabelleSheet.EnteringCellEventHandler( BaseSheet_EnteringCell );
            }
        }

        /// <summary>
        /// An exception while building or raising the caption is passed to ShowException instead of
        /// leaving the handler.
        /// </summary>
        private void BaseSheet_EnteringCell( object sender , GrapeCity.Win.ElTabelleSheet.EnteringCellEventArgs e )
        {
            try
            {
                OnUpdateCaption( new UpdateCaptionEventArgs( GetRowCaption( e.NewPosition.Row ) ) );
            }
            catch ( Exception ex )
            {
                ShowException( ex );
            }
        }

        public override void SetValue()
        {
            try
            {
                BaseSheet.BeginUpdate();

                /* Value */
                Enum.GetValues( typeof( Rows ) )
                    .Cast<Rows>()
                    .Iterate( row => 
                    {
                        SetCellValue( Columns.Propety , row , row );
                        // The Propety cell holds the Rows member itself, and the Value cell holds
                        // the Settings property read by that member's name.
                        SetCellValue( Columns.Value , row , ReflectionUtils.GetPropertyValue( row.ToString() , Settings ) );

                        // The tag lets SetDefault and Save map a sheet row back to its member.
                        BaseSheet.Rows[ (int) row ].Tag = row;
                        BaseSheet.Rows[ (int) row ].Hidden = !IsAvailableRow( row , CurrentCountry );
                    } );

                // Ú×‚ÌƒZƒ‹‚Ì‚‚³‚É‡‚í‚¹‚Äƒwƒbƒ_[s‚Ì‚‚³‚ğ»‚ç‚¹
                BaseSheet.AutofitRowHeight();
                // The caption for the row that is active at load time is raised here, without
                // waiting for EnteringCell.
                BaseSheet.SetSheetShortCut();

                /* ƒL[ƒ{[ƒh‚ÉÚG‚·‚é‚Ü‚Å‚ÍLimitnŒˆ‚ßÅ‚Ì€–Ú‚É‚Â‚¢‚Ä‰Šúİ’è‚·‚é */
                OnUpdateCaption( new UpdateCaptionEventArgs( GetRowCaption( this.BaseSheet.ActivePosition.Row ) ) );
            }
            finally
            {
                BaseSheet.EndUpdate();
            }
        }

        public override void SetDefault()
        {
            // When ConfirmSetDefault returns false, nothing changes.
            if ( !ConfirmSetDefault() )
            {
                return;
            }

            try
            {
                BaseSheet.BeginUpdate();

                // A freshly initialized model supplies the defaults. Only the Value column is
                // overwritten, and Settings stays untouched until Save.
                EngineerFileOtherModel defaultModel = new EngineerFileOtherModel();
                defaultModel.Initialize( this.Message );

                Enumerable.Range( 0, BaseSheet.MaxRows )
                    .Iterate( i => 
                    {
                        Rows row = (Rows) BaseSheet.Rows[ i ].Tag;
                        SetCellValue( Columns.Value , row , ReflectionUtils.GetPropertyValue( row.ToString() , defaultModel ) );
                    } );
            }
            finally
            {
                BaseSheet.EndUpdate();
            }
        }

        public override void Validate()
        {
            Enumerable.Range( 0, BaseSheet.MaxRows )
                .Iterate( i => 
                {
                    // Rows whose Value cell has no TextEditor are skipped. The text of every other
                    // row goes to ValidateExclusionChar.
                    if ( BaseSheet.GetEditor<TextEditor>( (int) Columns.Value , i ) == null )
                    {
                        return;
                    }

                    string value = BaseSheet.GetText( (int) Columns.Value , i );

                    /* CsvSeparator‚É¶‚¹A‹ÖÖ•¶š‚ª‚ ‚é‚©‚Ìƒ`ƒFƒbƒN */
                    ValidateExclusionChar( value );
                } );
        }

        public override void Save()
        {
            Enumerable.Range( 0, BaseSheet.MaxRows )
                .Iterate( i => 
                {
                    string row = ( (Rows) BaseSheet.Rows[ i ].Tag ).ToString();
                    object value = BaseSheet.GetValue( (int) Columns.Value , i );

                    PropertyInfo pName = Settings.GetType().GetProperty( row );
                    // For int properties the value goes through Convert.ToInt32, so 5.0 becomes 5
                    // and an empty (null) cell becomes 0. Every other property takes the cell
                    // value as it is.
                    if ( pName.PropertyType == typeof( int ) )
                    {
                        value = Convert.ToInt32( value );
                    }

                    pName.SetValue( Settings , value , null );
                } );
        }

        private void SetCellValue( Columns column, Rows row, object value )
        {
            BaseSheet.SetValue( (int) column , (int) row , value );
        }

        /// <summary>
        /// Casts the index to Rows and defers to the overload below.
        /// </summary>
        private bool IsAvailableRow( int row , CountryTypes country )
        {
            return IsAvailableRow( (Rows) row , country );
        }

        private bool IsAvailableRow( Rows self , CountryTypes country )
        {
            // In Japan every row is shown. Elsewhere the four rows listed below are hidden and the
            // rest are shown.
            if ( country.IsJapan() )
            {
                return true;
            }

            switch ( self )
            {
                case Rows.HeaderPattern:
                case Rows.ScheduleCount:
                case Rows.CalendarCount:
                case Rows.DeviceNumberLength:
                    return false;

                default:
                    return true;
            }
        }

        private string GetRowCaption( int row )
        {
            return this.Message.GetMessage( GetRowMessageID( row ) );
        }

        /// <summary>
        /// Captions use consecutive message IDs from 2701: row 0 (HeaderPattern) maps to 2701 and
        /// row 3 (CalendarCount) maps to 2704.
        /// </summary>
        private MessageID GetRowMessageID( int row )
        {
            return (MessageID) ( 2701 + row );
        }
    }
}
