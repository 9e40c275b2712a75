/*
 * Extension methods that set which tabs of an UltraTabControl are captioned, shown and selected.
 * SetTabText looks up each tab's caption by the pair of screen name and tab page name. ShowOnlyTab
 * sets the visibility of every page against a given set through VisibleTab from the page
 * extensions. SelectFirstTab selects the first tab that is still visible, so calling it after
 * ShowOnlyTab selects one of the pages just shown.
 */
namespace Midarel.SFC.Extensions
{
    using Infragistics.Win.UltraWinTabControl;
    using VALRIVIA.Framework.Globalization.Localizer;
    using System.Collections.Generic;
    using System.Linq;
    using Midarel.SFC.Extensions;

    /// <summary>
    /// <see cref="UltraTabControl"/> 型の拡張メソッドを表すクラスです。
    /// </summary>
    public static class UltraTabControlExtensions
    {
        #region Public Method

        /// <summary>
        /// タブのテキストをリソースから設定します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabControl"/>オブジェクト</param>
        /// <param name="baseWindow">タブを持つ画面</param>
        /// <param name="controlManager">リソースを管理するクラス</param>
        public static void SetTabText(this UltraTabControl self, BaseWindow baseWindow, VALRIVIA.Framework.UI.Forms.Control.ControlManager controlManager)
        {
            // When no resource matches, ?. yields null, and the tab text is set to null rather
            // than keeping its existing text.
            self.Tabs.OfType<UltraTab>().Iterate(x => x.Text = controlManager.Resource.GetResourceEntity(new ResourceEntity(baseWindow.Name, x.TabPage.Name))?.Text);
        }

        /// <summary>
        /// 指定したページのみをタブに表示します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabControl"/>オブジェクト</param>
        /// <param name="page">タブに表示するページ</param>
        public static void ShowOnlyTab(this UltraTabControl self, UltraTabPageControl page)
        {
            // Wraps the single page in an array so the set-based overload decides visibility for
            // every page.
            self.ShowOnlyTab(new[] { page });
        }

        /// <summary>
        /// 指定したページのみをタブに表示します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabControl"/>オブジェクト</param>
        /// <param name="pages">タブに表示するページ</param>
        public static void ShowOnlyTab(this UltraTabControl self, IEnumerable<UltraTabPageControl> pages)
        {
            // Pages without a Tab are skipped because VisibleTab dereferences Tab. Every other
            // page is shown only if it is in the set. pages.Contains is evaluated once per page,
            // so a lazy sequence is enumerated again for each one.
            self.Controls.OfType<UltraTabPageControl>()
                .Where(x => x.Tab != null)
                .Iterate(x => x.VisibleTab(pages.Contains(x)));
        }

        /// <summary>
        /// タブ内にある先頭のタブを選択状態にします。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabControl"/>オブジェクト</param>
        public static void SelectFirstTab(this UltraTabControl self)
        {
            // Takes the first visible tab in the order of the Tabs collection, so hidden leading
            // tabs are passed over.
            self.Tabs.OfType<UltraTab>()
                .FirstOrDefault(x => x.Visible)
                .ExistAction(x => x.Selected = true);
        }

        #endregion Public Method
    }
}
