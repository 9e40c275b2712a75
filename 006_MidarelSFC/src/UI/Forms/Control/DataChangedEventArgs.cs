/*
 * Carries event data for a change between two values of a struct type T, Before and After, plus an
 * optional untyped Value. The constructor sets all three once. GetValue casts Value to the type
 * the caller asks for.
 */
using System;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// データの変化のためのイベント データを提供します。
    /// </summary>
    public class DataChangedEventArgs<T> : EventArgs where T : struct
    {
        /// <summary>
        /// 変化前の値を取得します。
        /// </summary>
        public T Before { get; private set; }

        /// <summary>
        /// 変化後の値を取得します。
        /// </summary>
        public T After { get; private set; }

        /// <summary>
        /// 変化値を取得します。
        /// </summary>
        public object Value { get; private set; }

        public DataChangedEventArgs(T before, T after, object value = null)
        {
            Before = before;
            After = after;
            Value = value;
        }

        /// <summary>
        /// 変化値を静的キャストして取得します。
        /// </summary>
        public TValue GetValue<TValue>()
        {
            // A Value of the wrong type throws InvalidCastException. A null Value throws
            // NullReferenceException for a value type and gives null for a reference type.
            return (TValue)Value;
        }
    }
}
