/*
 * ListView extension that adds a designer-visible SaveColumnWidth flag, which this class only
 * stores; BasicListView is a concrete subclass with no additions.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ListView 機能拡張クラス
	/// </summary>
	[ToolboxBitmap(typeof(ListView))]
	public class AbstractListView : ListView, IControl
	{
        private bool _saveColumnWidth;

        public AbstractListView()
        {
        }

		[
		  Category("フレームワーク拡張"),
		  Description("カラム幅の読み込み及び保存を行うかどうかを示す値を取得または設定します。"),
		  DefaultValue(false)
		]
		public bool SaveColumnWidth
		{
			get { return _saveColumnWidth; }
			set { _saveColumnWidth = value; }
		}
	}


    /// <summary>
    /// 汎用リストビュー
    /// </summary>
    public class BasicListView : AbstractListView
	{
	    public BasicListView()
	    {
	    }
    }
}
