/*
 * Event arguments that carry one selected row's data object and cast it back on request.
 */
using System;

namespace Midarel.SFC.UI.Forms.Control
{
    public class SelectRowDataEventArgs : EventArgs
    {
        public object RowData { get; private set; }
        public SelectRowDataEventArgs(object data)
        {
            RowData = data;
        }
        public T GetData<T>()
        {
            // A direct cast throws InvalidCastException when RowData is not a T.
            return (T)RowData;
        }
    }
}
