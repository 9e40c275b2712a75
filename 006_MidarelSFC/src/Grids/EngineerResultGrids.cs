/*
 * Displays data read from another system across several grids, one per sheet. SetValue gives each
 * grid the results whose Key matches that grid's SheetKey. Data records become rows of an
 * UltraDataSource, and Header records become a stack of column groups above the columns. Columns
 * are only added, never removed, so a grid keeps the widest column set it has shown. Every column
 * is made read-only and given a fixed width.
 */
namespace Midarel.SFC.Grids
{
    using Infragistics.Win.UltraWinDataSource;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinTabControl;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using Midarel.SFC.Extensions;
    using Midarel.SFC.Models;
    using Midarel.SFC.UI.Forms.Control;

    /// <summary>
    /// 他システムから読み込む情報のグリッドクラスです。
    /// </summary>
    public class EngineerResultGrids
    {
        #region Property

        /// <summary>
        /// 処理対象のグリッドを取得します。
        /// </summary>
        public BasicGrid[] BaseGrids { get; private set; }

        /// <summary>
        /// メッセージを管理するクラスを取得します。
        /// </summary>
        public MessageManager Message { get; private set; }

        #endregion Property

        #region Constructor

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="grids">シート違いのグリッドを持つグリッドクラス</param>
        /// <param name="message">メッセージを管理するクラス</param>
        public EngineerResultGrids(BasicGrid[] grids, MessageManager message)
        {
            // The array is kept as given, and SetValue walks it on every call.
            this.BaseGrids = grids;
            this.Message = message;
        }

        #endregion Constructor

        #region Method

        /// <summary>
        /// 値を表示します。
        /// </summary>
        public void SetValue(EngineerFileResultModel[] results)
        {
            this.BaseGrids.Iterate(grid =>
            {
                try
                {
                    // Each grid has its own try/finally, so EndUpdate runs for that grid even if
                    // filling it throws.
                    grid.BeginUpdate();

                    // This is a deferred query, so it is evaluated again by Max and by each Where
                    // below.
                    var sheetKeyResults = results.Where(r => grid.SheetKey.IsKeyword(r.Key));

                    // グリッドのデータソースを設定されているか確認して、設定されていなければ新しく作る
                    var newSource = grid.DataSource as UltraDataSource ?? new UltraDataSource();

                    // 指定キーワードの列の最大列情報を取得
                    // 列を調整
                    var count = sheetKeyResults.Max(r => (int?)r.Items.Length) ?? 0;
                    // Only missing columns are added. For example, with 3 existing columns and a
                    // widest record of 5 items, subtractCount is 2 and C3 and C4 are added. If no
                    // record matches, count is 0 and nothing is added.
                    var subtractCount = count - newSource.Band.Columns.Count;
                    if (subtractCount > 0)
                    {
                        Enumerable.Range(newSource.Band.Columns.Count, subtractCount).Iterate(x =>
                        {
                            newSource.Band.Columns.Add($"C{x}", typeof(string));
                        });
                    }

                    // Groups are cleared on every call, so headers from an earlier call do not
                    // stay.
                    var band = grid.DisplayLayout.Bands[0];
                    band.Groups.Clear();

                    // グリッドのデータを更新する
                    newSource.Rows.Clear();

                    // データ列の情報を追加する
                    sheetKeyResults.Where(r => r.Type == EngineerFileResultType.Data).Iterate(r => newSource.Rows.Add(r.Items));
                    // The rows are filled before the source is assigned to the grid.
                    grid.DataSource = newSource;

                    // ヘッダの情報を追加する
                    var groupDictonary = new Dictionary<int, UltraGridGroup>();

                    // Header records are handled from the highest Index down. For each item
                    // position i, the first group becomes the column's parent and each later group
                    // becomes the parent of the previous one, so the lowest Index ends up
                    // outermost. For example, with headers of Index 2 and 1 over column 0, group
                    // 2_0 sits directly above the column and group 1_0 sits above that.
                    sheetKeyResults.Where(r => r.Type == EngineerFileResultType.Header)
                                   .OrderByDescending(r => r.Index)
                                   .Iterate(r =>
                                   {
                                       r.Items.Iterate((x, i) =>
                                       {
                                           // The group key combines header Index and item
                                           // position, and the item text is the group caption.
                                           var group = band.Groups.Add($"{r.Index}_{i}", x);

                                           if (groupDictonary.ContainsKey(i))
                                           {
                                               groupDictonary[i].RowLayoutGroupInfo.ParentGroup = group;
                                               groupDictonary[i] = group;
                                           }
                                           else
                                           {
                                               // A header item at position i is attached to column
                                               // i of the band.
                                               band.Columns[i].RowLayoutColumnInfo.ParentGroup = group;
                                               groupDictonary.Add(i, group);
                                           }
                                       });
                                   });

                    band.Columns.Cast<UltraGridColumn>().Iterate(x =>
                    {
                        // Every column gets width 80 and no label, including columns kept from
                        // earlier calls, so only the group headers show captions.
                        x.Width = 80;
                        x.RowLayoutColumnInfo.LabelPosition = LabelPosition.None;

                        // ユーザが値を変更できない
                        x.CellActivation = Activation.NoEdit;

                        // 無効時の文字色を通常の文字色にする
                        x.CellAppearance.ForeColorDisabled = SystemColors.ControlText;
                    });
                }
                finally
                {
                    // EndUpdate runs for this grid even if filling it fails.
                    grid.EndUpdate();
                }
            });
        }

        #endregion Method
    }
}
