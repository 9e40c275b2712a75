/*
 * Internal event data naming a field index and how focus should move to it, plus optional
 * direction and text-selection state. Every property stays writable after construction, so
 * handlers can change the values.
 */
using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 拡張ネットワークボックスのフォーカスイベント情報クラスです。
    /// (Microsoft的にお勧めできない独自のイベント構成だがFWの設計の問題上宜しく)
    /// </summary>
    internal class NetworkBoxFocusEventArgs : EventArgs
	{
		/// <summary>
		/// Index of the field the event refers to, stored without any range check.
		/// </summary>
		private int _fieldIndex;
		private Action _action;
		private Direction _direction;
		private Selection _selection;
        
        /// <summary>
        /// フィールド インデックスの取得/設定
        /// </summary>
        public int FieldIndex
        {
            get { return _fieldIndex; }
            set { _fieldIndex = value; }
        }

        /// <summary>
        /// カーソルの移動種別の取得/設定（BitFlag）
        /// </summary>
        public Action Action
        {
            get { return _action; }
            set { _action = value; }
        }

        /// <summary>
        /// カーソルの移動方向の取得/設定
        /// </summary>
        public Direction Direction
        {
            get { return _direction; }
            set { _direction = value; }
        }
        
        /// <summary>
        /// 文字列選択状態の取得/設定
        /// </summary>
        public Selection Selection
        {
            get { return _selection; }
            set { _selection = value; }
        }

        /// <summary>
        /// フォーカスイベント情報クラスのインスタンスを初期化します。
        /// </summary>
        public NetworkBoxFocusEventArgs(int fieldIndex, Action action)
        {
            // This overload leaves Direction and Selection at their type defaults.
            _fieldIndex = fieldIndex;
            _action = action;
        }
        
        /// <summary>
        /// フォーカスイベント情報クラスのインスタンスを初期化します。
        /// </summary>
        public NetworkBoxFocusEventArgs(int fieldIndex, Action action, Direction direction, Selection selection)
        {
            // Full overload; all four values are stored as given, with no checks.
            _fieldIndex = fieldIndex;
            _action = action;
            _direction = direction;
            _selection = selection;
        }
    }
}
