/*
 * Fills several sheets from one list of result lines. Each sheet takes only the results whose Key
 * its SheetKey accepts as a keyword, so a result can land on several sheets or on none.
 * Header-type results become column header rows, and the others become data rows appended in
 * order. After filling, the rows are autofitted, the header rows take the height of a placeholder
 * header row, and that placeholder is removed.
 */
using System;
using System.Linq;
using Midarel;
using Midarel.SFC;
using Midarel.SFC.Models;
using Midarel.SFC.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using VALRIVIA.Framework.UI.Forms.Control;
using System.Windows.Forms;
using Midarel.SFC.Extensions;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace Midarel.SFC.Sheets
{
    /// <summary>
    /// •úŒÊ•t‚¯ƒŠƒXƒg‰Šú‰»ŠÔ‚Ìƒf[ƒ^‚ğ”½‰f‚·‚éƒV[ƒg‚Ì“®‚«‚ğ’è‹`‚·‚é‚Ù‚«
    /// </summary>
    public class EngineerResultSheets
    {
		public ModelSheet[] BaseSheets
        {
            get;
            private set;
        }

        public MessageManager Message
        {
            get;
            private set;
        }

        public EngineerResultSheets( ModelSheet[] sheets, MessageManager message )
        {
            BaseSheets = sheets;
            Message = message;

            // Sorting is turned off on every sheet once, in the constructor.
            BaseSheets.Iterate( s => 
            {
                s.SortEnabled = false;
            } );
        }

        public void SetValue( EngineerFileResultModel[] results )
        {
            BaseSheets.Iterate( sheet => 
            {
                try
                {
                    // Inside the update the sheet is cleared and header row 0 is kept as a
                    // placeholder, so header results land from row 1. The rows are then
                    // autofitted, every header row takes row 0's height, and row 0 is removed.
                    sheet.BeginUpdate();

                    sheet.MaxRows = 0;
                    sheet.MaxColumns = 0;
                    sheet.ColumnHeaders.MaxRows = 1;

                    results.Where( r => sheet.SheetKey.IsKeyword( r.Key ) )
                        .Iterate( x => { SetData( sheet, x ); } );

                    // Ú×‚ÌƒZƒ‹‚Ì‚‚³‚É‡‚í‚¹‚Äƒwƒbƒ_[s‚Ì‚‚³‚ğ»‚ç‚¹
                    sheet.AutofitRowHeight();

                    // ƒwƒbƒ_[’l“¯m‚Í —ñ•êŠ‚¹‚·‚é‚Ì‚Åƒwƒbƒ_[‚Ìè‘O‚Ì‚‚³‚ÍŒˆ‚ß‚ç‚ê‚ÄE
                    // ƒwƒbƒ_[s‚ÉÚ×‚ÌƒZƒ‹‚Ì‚‚³‚ğ”½‰f‚·‚é
                    // ‚±‚ªw’è‚³‚ê‚È‚¢‚¯‚ÆŠÔ‚ª•s‚­‚ê‚·‚¬
                    sheet.ColumnHeaders.SetAllRowsHeight( sheet.ColumnHeaders.GetRow( 0 ).Height );

                    // ƒwƒbƒ_[s‚ÌÁ‚·
                    sheet.ColumnHeaders.RemoveRow( 0 );

                    // ƒwƒbƒ_[‚Ìs”‚³‚ğ­‚³‚­‚·‚é
                    if ( sheet.ColumnHeaders.MaxRows > 1 )
                    {
                        // After the placeholder is removed, the header row count is lowered by one
                        // when more than one row remains.
                        sheet.ColumnHeaders.MaxRows--;
                    }
                }
                finally
                {
                    sheet.EndUpdate();
                }
            } );
        }

        private void SetData( ModelSheet sheet, EngineerFileResultModel result )
        {
            // Columns only grow: a sheet with 3 columns gets 5 for a 5-item result, and a sheet
            // with 8 columns stays at 8.
            if ( ( sheet.MaxColumns - 1 ) < result.Items.Length )
            {
                sheet.MaxColumns = result.Items.Length;
            }

            if ( result.Type == EngineerFileResultType.Header )
            {
                // rowIndex equals the current header count, so the check below always holds and
                // each header result appends one row; with only the placeholder present, the first
                // header fills row 1.
                int rowIndex = sheet.ColumnHeaders.MaxRows;
                if ( ( sheet.ColumnHeaders.MaxRows - 1 ) < rowIndex )
                {
                    sheet.ColumnHeaders.MaxRows = rowIndex + 1;
                }

                result.Items.Iterate( ( x, i ) => { SetHeaderValue( sheet, i, rowIndex, x ); } );
            }
            else
            {
                // Likewise, each data result appends one row after the existing ones, starting at
                // row 0 after the reset.
                int rowIndex = sheet.MaxRows;
                if ( ( sheet.MaxRows - 1 ) < rowIndex )
                {
                    sheet.MaxRows = rowIndex + 1;
                }

                result.Items.Iterate( ( x, i ) => { SetCellValue( sheet, i, rowIndex, x ); } );
            }
        }

        private void SetCellValue( ModelSheet sheet, int column, int row, object value )
        {
            sheet.SetValue( column, row, value );
        }

        /// <summary>
        /// Header text goes into the caption of the header cell at that column and header row.
        /// </summary>
        private void SetHeaderValue( ModelSheet sheet, int column, int row, string value )
        {
            sheet.ColumnHeaders[ column, row ].Caption = value;
        }
    }
}
