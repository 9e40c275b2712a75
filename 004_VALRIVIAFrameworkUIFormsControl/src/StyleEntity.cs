using System;
using System.ComponentModel;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// スタイルのエンティティを表します。
    /// </summary>
	public class StyleEntity : AbstractEntity, IComparable, IComparable<StyleEntity> 
    {
        /// <summary>
        /// 管理キーを取得します。
        /// </summary>
        public string Key
        {
            get
            {
                //大文字小文字でかかわらないようにすべて大文字にしています
                string win = string.Empty;
                if (!string.IsNullOrEmpty(this.Window))
                {
                    // Trimmed and upper-cased so window names differing only in case or
                    // surrounding spaces match, for example " Main " becomes "MAIN".
                    win = this.Window.Trim().ToUpper();
                }
                string con = string.Empty;
                if (!string.IsNullOrEmpty(this.Control))
                {
                    con = this.Control.Trim().ToUpper();
                }
                // Null or empty parts become empty, so a window "Main" with no control gives
                // "MAIN.".
                return string.Format("{0}.{1}", win, con);
            }
        }

        /// <summary>
        /// ウィンドウ名を取得または設定します。
        /// </summary>
        [DefaultValue("")]
        public string Window
        {
            get { return this._window; }
            set { this._window = value; }
        }

		/// <summary>
		/// コントロール名を取得または設定します。
		/// </summary>
		[DefaultValue("")]
		public string Control
		{
			get { return this._control; }
			set { this._control = value; }
		}

		/// <summary>
		/// コントロールのフォント名を取得または設定します。
		/// </summary>
		[DefaultValue("")]
		public string FontName
		{
			get { return this._fontName; }
			set { this._fontName = value; }
		}

        private string _window = string.Empty;
        private string _control = string.Empty;
        private string _fontName = string.Empty;

		/// <summary>
		/// <see cref="StyleEntity"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public StyleEntity()
		{
		}

		/// <summary>
		/// ウィンドウ名およびコントロール名を指定して、<see cref="StyleEntity"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="control">コントロール名</param>
		public StyleEntity(string window, string control)
		{
            this._window = window;
			this._control = control;
		}

		/// <summary>
		///	この インスタンスの複製を作成します。
		/// </summary>
        /// <returns>複製されたインスタンス</returns>
		public StyleEntity Clone()
		{
            // Shallow copy; the three strings are shared, which is enough because strings are
            // immutable.
            return (StyleEntity)this.ShallowClone();
		}

        #region 比較		-------------------------------------------------------------
        /// <summary>
        /// 同じ型の別のオブジェクトと比較し、順序付けられた値の関係を定義する一定の値を返します。
        /// </summary>
        /// <param name="obj">比較する 2 つのオブジェクトの 1 つ</param>
        /// <returns>値の条件
        /// 0 より小さい値	この値を <c>other</c> と比較した場合、この値は <c>other</c> より小さい。
        /// 0 である値		この値を <c>other</c> と比較した場合、この値は <c>other</c> と等しい。
        /// 0 より大きい値	この値を <c>other</c> と比較した場合、この値は <c>other</c> より大きい。
        /// </returns>
        public int CompareTo(object obj)
        {
            if (!(obj is StyleEntity))
            {
                throw new ArgumentException("obj");
            }
            return this.CompareTo((StyleEntity)obj);
        }

        /// <summary>
        /// 同じ型の別のオブジェクトと比較し、順序付けられた値の関係を定義する一定の値を返します。
        /// </summary>
        /// <param name="other">比較するオブジェクト</param>
        /// <returns>値の条件
        /// 0 より小さい値	この値を <c>other</c> と比較した場合、この値は <c>other</c> より小さい。
        /// 0 である値		この値を <c>other</c> と比較した場合、この値は <c>other</c> と等しい。
        /// 0 より大きい値	この値を <c>other</c> と比較した場合、この値は <c>other</c> より大きい。
        /// </returns>
        public int CompareTo(StyleEntity other)
        {
            if (other == null)
            {
                throw new ArgumentNullException("other");
            }
            // Orders by the normalized Key, so sorting agrees with the case-insensitive lookup.
            return this.Key.CompareTo(other.Key);
        }
        #endregion 比較
	}
}
