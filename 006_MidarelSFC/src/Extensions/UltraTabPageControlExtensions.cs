namespace Midarel.SFC.Extensions
{
    using Infragistics.Win.UltraWinTabControl;

    /// <summary>
    /// <see cref="UltraTabPageControl"/> 型の拡張メソッドを表すクラスです。
    /// </summary>
    public static class UltraTabPageControlExtensions
    {
        #region Public Method

        /// <summary>
        /// タブが選択されているかどうかを取得します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabPageControl"/>オブジェクト</param>
        /// <returns>タブが選択されている場合は <c>true</c> 、それ以外の場合は <c>false</c> 。</returns>
        public static bool Selected(this UltraTabPageControl self)
        {
            // A page with no tab counts as not selected.
            return self.Tab?.Selected ?? false;
        }

        /// <summary>
        /// タブが表示されているかどうかを取得します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabPageControl"/>オブジェクト</param>
        /// <returns>タブが表示されている場合は <c>true</c> 、それ以外の場合は <c>false</c> 。</returns>
        public static bool Visibled(this UltraTabPageControl self)
        {
            // A page with no tab counts as not visible.
            return self.Tab?.Visible == true;
        }

        /// <summary>
        /// タブを表示します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabPageControl"/>オブジェクト</param>
        public static void ShowTab(this UltraTabPageControl self)
        {
            // This throws if the page has no Tab. Callers must check first, as ShowOnlyTab does.
            self.Tab.Visible = true;
        }

        /// <summary>
        /// タブを非表示にします。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabPageControl"/>オブジェクト</param>
        public static void HideTab(this UltraTabPageControl self)
        {
            self.Tab.Visible = false;
        }

        /// <summary>
        /// タブの表示、非表示を設定します。
        /// </summary>
        /// <param name="self">処理対象の<see cref="UltraTabPageControl"/>オブジェクト</param>
        /// <param name="visible">タブを表示するかどうか</param>
        public static void VisibleTab(this UltraTabPageControl self, bool visible)
        {
            // Like ShowTab, this needs a non-null Tab.
            self.Tab.Visible = visible;
        }

        #endregion Public Method
    }
}
