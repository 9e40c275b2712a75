/*
 * Shows each object setting of a project as a sheet row with a Use check cell and an Object cell,
 * and writes the checks back. SetValue rebuilds the rows and tags each one with its item.
 * SetAllValue and SetDefault change only the visible Use cells. Save reads every row's Use cell
 * back into the item held in that row's tag, so SetValue must run before Save.
 */
using System;
using System.Linq;
using Midarel.SFC.Models;
using Midarel.SFC.UI.Forms.Control;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Extensions;
using GrapeCity.Win.ElTabelleSheet;

namespace Midarel.SFC.Sheets
{
    public class EngineerObjectUsageSheets : AbstractEngineerSheets
    {
        /// <summary>
        /// Member order gives the column index through the int cast in SetCellValue: Use is column
        /// 0 and Object is column 1.
        /// </summary>
        private enum Columns
        {
            Use,
            Object,
        }

        public EngineerFileObjectModel Objects
        {
            get;
            private set;
        }

        public EngineerObjectUsageSheets( ModelSheet sheet, MessageManager message, EngineerFileProjectModel project )
            : base( sheet , message )
        {
            Objects = project.Objects;
        }

        public override void SetValue()
        {
            try
            {
                BaseSheet.BeginUpdate();

                /* Value */
                BaseSheet.MaxRows = 0;

                // Rows grow one per item, so three items end up in rows 0, 1 and 2, each written
                // right after MaxRows is raised.
                Objects.Settings.Iterate( item => 
                {
                    BaseSheet.MaxRows += 1;
                    int rowIndex = BaseSheet.MaxRows - 1;

                    SetData( rowIndex , item );
                } );

                // Ú×‚ÌƒZƒ‹‚Ì‚‚³‚É‡‚í‚¹‚Äƒwƒbƒ_[s‚Ì‚‚³‚ğ»‚ç‚¹
                BaseSheet.AutofitRowHeight();
                BaseSheet.SetSheetShortCut();
            }
            finally
            {
                // EndUpdate sits in finally so that BeginUpdate and EndUpdate stay paired even if
                // filling a row throws.
                BaseSheet.EndUpdate();
            }
        }

        public override void SetDefault()
        {
            SetAllValue( false );
        }

        public void SetAllValue( bool value )
        {
            try
            {
                BaseSheet.BeginUpdate();

                // Hidden rows, whose type is not available for the current country, keep their Use
                // value.
                Enumerable.Range( 0, BaseSheet.MaxRows )
                    .Iterate( i => 
                    {
                        if ( !BaseSheet.Rows[ i ].Hidden )
                        {
                            SetCellValue( Columns.Use , i , value );
                        }
                    } );
            }
            finally
            {
                BaseSheet.EndUpdate();
            }
        }

        public override void Validate()
        {
            // nop
        }

        public override void Save()
        {
            // Every row is read, hidden ones included, and its Use cell is converted to bool into
            // the item that SetData stored in the row tag.
            Enumerable.Range( 0, BaseSheet.MaxRows ).Iterate( i => 
            {
                GetRowTag<EngineerFileObjectItemModel>(i).Use = Convert.ToBoolean(
                    BaseSheet.GetValue((int)Columns.Use, i));
            } );
        }

        private void SetData( int row, EngineerFileObjectItemModel item )
        {
            // The sheet grows only when the row lies past the end; called from SetValue, the row
            // is already the last one, so this does not fire.
            if ( ( BaseSheet.MaxRows - 1 ) < row )
            {
                BaseSheet.MaxRows = row + 1;
            }

            SetCellValue( Columns.Use, row, item.Use );
            SetCellValue( Columns.Object, row, item.Type );
            BaseSheet.Rows[ row ].Tag = item;
            // The row stays loaded but is hidden when the item's type is not available for
            // CurrentCountry.
            BaseSheet.Rows[ row ].Hidden = !item.Type.IsAvailable( CurrentCountry );
        }

        private void SetCellValue( Columns column, int row, object value )
        {
            BaseSheet.SetValue( (int) column , row , value );
        }
    }
}
