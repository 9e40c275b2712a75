/*
 * Shows indoor capacity records in a grid and reports which one the user picks. SetValue drops
 * capacity-model records, applies an optional name filter and binds the result as an array. It
 * then activates the first visible row. For the DigitalIO case it also locks rows using the
 * dictionary stored by Initialize. SourceItems reads that bound array back, so each row's
 * ListIndex maps to its record for SelectedCapacity, double-click and SetActiveRow. Initialize
 * must run before SetValue is called with DigitalIO, because the row lookup reads DioDictionary.
 */
using System;

namespace Midarel.SFC.UI.Forms.Control

{
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using Infragistics.Win.UltraWinGrid;
    using VALRIVIA.Framework.UI.Forms.Control;
    using Midarel.Entity;
    using Midarel.SFC;
    using Midarel.SFC.Entity;
    using Midarel.SFC.Extensions;

      
    public partial class IndoorSelectModelGridView : AbstractGridView
    {        
        public Dictionary<int, IndoorCapacity> DioDictionary { get; private set; }

        /// <summary>
        /// グリッドを取得します。
        /// </summary>
        public override BasicGrid Grid
        {
            get { return this.IndoorModelsGrid; }
        }

        /// <summary>
        /// 選択されている対象の能力を取得します。
        /// </summary>
        public IndoorCapacity SelectedCapacity
        {
            get
            {
                if (this.Grid.ActiveRow == null) return null;
                // ListIndex is the position in the array that SetValue bound, so it indexes
                // SourceItems directly.
                return this.SourceItems[this.Grid.ActiveRow.ListIndex];
            }
        }

        private IndoorCapacity[] SourceItems
        {
            // Returns an empty array when nothing is bound or the source is not an
            // IndoorCapacity[], so callers never get null. Indexing that empty array still throws.
            get { return this.Grid.DataSource as IndoorCapacity[] ?? new IndoorCapacity[] { }; }
        }

        public IndoorSelectModelGridView()
        {
            this.InitializeComponent();
            this.Grid.DoubleClickCell += this.Grid_DoubleClickCell;
        }

        /// <summary>
        /// ダブルクリック時の処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Grid_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            try
            {
                var cs = this.SourceItems[e.Cell.Row.ListIndex];
                // Any failure in the lookup or in the raised event is shown through ShowException
                // instead of escaping the grid event.
                this.OnCellDoubleClick(new SelectRowDataEventArgs(cs));
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// 画面データを設定します。
        /// </summary>
        /// <param name="message"></param>
        /// <param name="parameter"></param>
        /// <param name="dioDictionary"></param>
        public void Initialize(Parameter parameter, Dictionary<int, IndoorCapacity> dioDictionary, MessageManager message) 
        {
            base.Initialize(message, parameter);
            this.DioDictionary = dioDictionary;

            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// グリッドにデータセットを設定します。
        /// </summary>
        /// <param name="filterText"></param>
        /// <param name="capacities"></param>
        /// <param name="modelType"></param>
        public void SetValue(IEnumerable<IndoorCapacity> capacities, ModelTypes modelType, string filterText)
        {
            try
            {
                this.Grid.BeginUpdate();

                // リストを取得       
                var value = capacities.Where(x => !x.IsCapacityModel);

                // A null, empty or whitespace filter leaves the list unfiltered.
                value = string.IsNullOrWhiteSpace(filterText) ? value : value.Where(x => x.Name.HasKeyIndexOf(filterText));  
                
                this.Grid.DataSource = value.ToArray();

                if (modelType == ModelTypes.DigitalIO)
                {
                    // IDU選択指示画面からの呼出の場合
                    var array = this.SourceItems;
                    this.Grid.GetDataRows(false).Iterate(r =>
                    {
                        var c = array[r.ListIndex];
                        // DioDictionary is keyed by the record's No, and a missing key throws.
                        // When OutdoorNo converts to true the row becomes NoEdit; otherwise its
                        // activation is left unchanged.
                        r.Activation = Convert.ToBoolean(this.DioDictionary[c.No].OutdoorNo) ? Activation.NoEdit : r.Activation;
                    });
                }

                // After every rebind, the first visible row becomes active and selected.
                this.Grid.ActiveRow = this.Grid.Rows.GetRowAtVisibleIndex(0);
                this.Grid.SetSelectedActiveRow();
            }
            finally
            {
                // EndUpdate runs in finally, so the grid resumes painting even when binding or
                // locking fails.
                this.Grid.EndUpdate();
            }            
        }

        /// <summary>
        /// 行を選択します。
        /// </summary>
        /// <param name="capacity"></param>
        public void SetActiveRow(IndoorCapacity capacity)
        {
            try
            {
                this.Grid.BeginUpdate();

                var array = this.SourceItems;

                // Matches rows with == against the bound records. When none match, it falls back
                // to the first visible row.
                this.Grid.ActiveRow = this.Grid.GetDataRows(false).FirstOrDefault(r => array[r.ListIndex] == capacity) ?? this.Grid.Rows.GetRowAtVisibleIndex(0);
                
                this.Grid.SetSelectedActiveRow();
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }
    }
}
