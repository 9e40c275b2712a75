/*
 * Carries the EnabledOperationType of a grid operation to event handlers; it is set only through
 * the constructor and cannot change afterwards.
 */
using System;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// グリッド操作イベントのデータを提供します。
    /// </summary>
    public class GridOperationEventArgs : EventArgs
    {
        /// <summary>
        /// 操作タイプを取得します。
        /// </summary>
        public EnabledOperationType Operation { get; private set; }

        public GridOperationEventArgs(EnabledOperationType operation)
        {
            Operation = operation;
        }
    }
}
