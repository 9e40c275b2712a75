using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Serialization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// リソースのエンティティを表します。
    /// </summary>
	public class PositionEntity : AbstractEntity, IComparable, IComparable<PositionEntity>
    {
        /// <summary>
        /// ステータスキーを取得または設定します。
        /// </summary>
		public string Key
		{
			get { return this._key; }
			set { this._key = value; }
		}

		/// <summary>
		/// 左上端の座標を取得または設定します。
		/// </summary>
		public Point Location
		{
			get { return this._location; }
			set { this._location = value; }
		}

        /// <summary>
        /// サイズを取得または設定します。
        /// </summary>
        public Size Size 
        {
			get { return this._size; }
			set { this._size = value; }
		}

        /// <summary>
        /// ウィンドウの状態を取得または設定します。
        /// </summary>
		[DefaultValue(FormWindowState.Normal)]
		public FormWindowState State
        {
			get { return this._state; }
			set { this._state = value; }
		}

		private Point _location;
		private Size _size;
		private FormWindowState _state;
        private string _key = string.Empty;

		/// <summary>
		/// <see cref="PositionEntity"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public PositionEntity()
		{
		}

		/// <summary>
		/// ステータス管理キーを指定して、<see cref="PositionEntity"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="key">ステータス管理キー</param>
		public PositionEntity(string key)
		{
            this._key = key;
		}

		/// <summary>
		/// ステータス管理キー、文字列値、および表示文字列値を指定して、<see cref="PositionEntity"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
        /// <param name="key">ステータス管理キー</param>
        /// <param name="location">左上端の座標</param>
        /// <param name="size">サイズ</param>
		public PositionEntity(string key, Point location, Size size)
		{
			this._key = key;
			this._location = location;
			this._size = size;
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
            if (!(obj is PositionEntity))
            {
                throw new ArgumentException("obj");
            }
            return this.CompareTo((PositionEntity)obj);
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
        public int CompareTo(PositionEntity other)
        {
            if (other == null)
            {
                throw new ArgumentNullException("other");
            }
            // Ordering is ordinal-by-culture string comparison of Key, the order lookups by key
            // depend on; a null Key here throws NullReferenceException.
            return this.Key.CompareTo(other.Key);
        }
        #endregion 比較
        
		/// <summary>
		/// 指定したマッピングが現在のマッピングと等しいかどうかを判断します。
		/// </summary>
		/// <param name="entity">現在のオブジェクトと比較するマッピング</param>
		/// <returns>マッピングが現在のマッピングと等しい場合は <c>true</c> ／等しくない場合は <c>false</c></returns>
		/// <exception cref="NullReferenceException"><paramref name="entity"/> が null 参照（Visual Basic では Nothing）です。</exception>
		public bool Equals(PositionEntity entity)
		{
			if (entity == null)
			{
				// Unlike CompareTo, a null argument raises NullReferenceException rather than
				// ArgumentNullException.
				throw new NullReferenceException();
			}
			
			// Equality is by Key alone; location, size and state are ignored.
			return (entity.Key == this.Key);
		}
    }
}
