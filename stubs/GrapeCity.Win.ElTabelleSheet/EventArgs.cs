// Stand-in for GrapeCity ElTabelleSheet: event data and handler types of the sheet.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>Handles a click on a header or a cell.</summary>
	public delegate void ClickEventHandler(object sender, ClickEventArgs e);

	/// <summary>Handles <see cref="Sheet.CellNotify"/>.</summary>
	public delegate void CellNotifyEventHandler(object sender, CellNotifyEventArgs e);

	/// <summary>Handles a change of column widths or row heights.</summary>
	public delegate void ResizedEventHandler(object sender, ResizedEventArgs e);

	/// <summary>Handles <see cref="Sheet.LeaveCell"/>.</summary>
	public delegate void LeaveCellEventHandler(object sender, LeaveCellEventArgs e);

	/// <summary>Handles <see cref="Sheet.EnteringCell"/>.</summary>
	public delegate void EnteringCellEventHandler(object sender, EnteringCellEventArgs e);

	/// <summary>Handles <see cref="Sheet.EnterEdit"/>.</summary>
	public delegate void EnterEditEventHandler(object sender, EnterEditEventArgs e);

	/// <summary>Handles <see cref="Sheet.LeaveEdit"/>.</summary>
	public delegate void LeaveEditEventHandler(object sender, LeaveEditEventArgs e);

	/// <summary>Handles <see cref="Sheet.ValueChanging"/>.</summary>
	public delegate void ValueChangingEventHandler(object sender, ValueChangingEventArgs e);

	/// <summary>Handles <see cref="Sheet.ValueChanged"/>.</summary>
	public delegate void ValueChangedEventHandler(object sender, ValueChangedEventArgs e);

	/// <summary>Handles <see cref="Sheet.ClippingData"/>.</summary>
	public delegate void ClippingDataEventHandler(object sender, ClippingDataEventArgs e);

	/// <summary>Handles <see cref="Sheet.BlockSelected"/>.</summary>
	public delegate void BlockSelectedEventHandler(object sender, BlockSelectedEventArgs e);

	/// <summary>Handles <see cref="ShortCut.ShortCutNotify"/>.</summary>
	public delegate void ShortCutNotifyEventHandler(object sender, ShortCutNotifyEventArgs e);

	/// <summary>
	/// A click on a header cell or a body cell.
	/// </summary>
	public class ClickEventArgs : EventArgs
	{
		private readonly int _column;
		private readonly int _row;

		internal ClickEventArgs(int column, int row)
		{
			_column = column;
			_row = row;
		}

		/// <summary>Column clicked.</summary>
		public int Column
		{
			get { return _column; }
		}

		/// <summary>Row clicked (for a column header: the header row).</summary>
		public int Row
		{
			get { return _row; }
		}
	}

	/// <summary>
	/// A notification about one cell; <see cref="CellEvent"/> carries the details of
	/// <see cref="CellNotifyEvents.DropOpen"/> and <see cref="CellNotifyEvents.Invalid"/>.
	/// </summary>
	public class CellNotifyEventArgs : EventArgs
	{
		private readonly CellNotifyEvents _name;
		private readonly Position _position;
		private readonly EventArgs _cellEvent;

		internal CellNotifyEventArgs(CellNotifyEvents name, Position position, EventArgs cellEvent)
		{
			_name = name;
			_position = position;
			_cellEvent = cellEvent ?? EventArgs.Empty;
		}

		/// <summary>Kind of notification.</summary>
		public CellNotifyEvents Name
		{
			get { return _name; }
		}

		/// <summary>Cell concerned.</summary>
		public Position Position
		{
			get { return _position; }
		}

		/// <summary>Details: <see cref="DropOpenEventArgs"/>, <see cref="InvalidEventArgs"/> or empty.</summary>
		public EventArgs CellEvent
		{
			get { return _cellEvent; }
		}
	}

	/// <summary>
	/// A drop-down is about to open; set <see cref="CancelEventArgs.Cancel"/> to keep it shut.
	/// </summary>
	public class DropOpenEventArgs : CancelEventArgs
	{
		internal DropOpenEventArgs()
		{
		}
	}

	/// <summary>
	/// The text being committed is not valid. With <see cref="Restore"/> (the default) the old
	/// value stays; with <see cref="CancelEventArgs.Cancel"/> the editor stays open.
	/// </summary>
	public class InvalidEventArgs : CancelEventArgs
	{
		private bool _restore = true;

		internal InvalidEventArgs()
		{
		}

		/// <summary>Whether the old value is kept when the editor closes.</summary>
		public bool Restore
		{
			get { return _restore; }
			set { _restore = value; }
		}
	}

	/// <summary>
	/// A run of columns (or rows) whose size changed.
	/// </summary>
	public class ResizedEventArgs : EventArgs
	{
		private readonly SpanSize _spanSize;

		internal ResizedEventArgs(int start, int count, int size)
		{
			_spanSize = new SpanSize(start, count, size);
		}

		/// <summary>The first index, the count and the new size.</summary>
		public SpanSize SpanSize
		{
			get { return _spanSize; }
		}
	}

	/// <summary>
	/// First index, count and new size of a resized run of columns or rows.
	/// </summary>
	public class SpanSize
	{
		private readonly int _start;
		private readonly int _count;
		private readonly int _size;

		internal SpanSize(int start, int count, int size)
		{
			_start = start;
			_count = count;
			_size = size;
		}

		/// <summary>First index.</summary>
		public int Start
		{
			get { return _start; }
		}

		/// <summary>Number of columns or rows.</summary>
		public int Count
		{
			get { return _count; }
		}

		/// <summary>New width or height in pixels.</summary>
		public int Size
		{
			get { return _size; }
		}
	}

	/// <summary>
	/// The active cell is about to be left.
	/// </summary>
	public class LeaveCellEventArgs : EventArgs
	{
		internal LeaveCellEventArgs()
		{
		}
	}

	/// <summary>
	/// The active cell is about to move to <see cref="NewPosition"/>.
	/// </summary>
	public class EnteringCellEventArgs : EventArgs
	{
		private readonly Position _newPosition;

		internal EnteringCellEventArgs(Position newPosition)
		{
			_newPosition = newPosition;
		}

		/// <summary>Cell that becomes active.</summary>
		public Position NewPosition
		{
			get { return _newPosition; }
		}
	}

	/// <summary>
	/// Editing of the active cell has started.
	/// </summary>
	public class EnterEditEventArgs : EventArgs
	{
		internal EnterEditEventArgs()
		{
		}
	}

	/// <summary>
	/// Editing of the active cell is about to end; <see cref="CancelEventArgs.Cancel"/> keeps the
	/// editor open.
	/// </summary>
	public class LeaveEditEventArgs : CancelEventArgs
	{
		internal LeaveEditEventArgs()
		{
		}
	}

	/// <summary>
	/// A cell value is about to change (by editing or by code);
	/// <see cref="CancelEventArgs.Cancel"/> keeps the old value, a handler that sets
	/// <see cref="Value"/> changes what the cell takes.
	/// </summary>
	public class ValueChangingEventArgs : CancelEventArgs
	{
		private readonly Position _position;
		private object _value;
		private readonly object _oldValue;

		internal ValueChangingEventArgs(Position position, object value, object oldValue)
		{
			_position = position;
			_value = value;
			_oldValue = oldValue;
		}

		/// <summary>Cell that changes.</summary>
		public Position Position
		{
			get { return _position; }
		}

		/// <summary>New value; the cell takes the value a handler sets here.</summary>
		public object Value
		{
			get { return _value; }
			set { _value = value; }
		}

		/// <summary>Current value.</summary>
		public object OldValue
		{
			get { return _oldValue; }
		}
	}

	/// <summary>
	/// A cell value changed (by editing or by code).
	/// </summary>
	public class ValueChangedEventArgs : EventArgs
	{
		private readonly Position _position;

		internal ValueChangedEventArgs(Position position)
		{
			_position = position;
		}

		/// <summary>Cell that changed.</summary>
		public Position Position
		{
			get { return _position; }
		}
	}

	/// <summary>
	/// A step of a clipboard operation. <see cref="Data"/> is <c>null</c> while a cell is being
	/// edited (the editor does the work); otherwise it holds the data put on or read from the
	/// clipboard. <see cref="CancelEventArgs.Cancel"/> stops the sheet's own handling.
	/// </summary>
	public class ClippingDataEventArgs : CancelEventArgs
	{
		private readonly ClippingAction _clippingAction;
		private readonly IDataObject _data;

		internal ClippingDataEventArgs(ClippingAction clippingAction, IDataObject data)
		{
			_clippingAction = clippingAction;
			_data = data;
		}

		/// <summary>Step of the operation.</summary>
		public ClippingAction ClippingAction
		{
			get { return _clippingAction; }
		}

		/// <summary>Clipboard data ("XML Spreadsheet" stream and text), or <c>null</c> while editing.</summary>
		public IDataObject Data
		{
			get { return _data; }
		}
	}

	/// <summary>
	/// The user selected a block of more than one cell.
	/// </summary>
	public class BlockSelectedEventArgs : EventArgs
	{
		internal BlockSelectedEventArgs()
		{
		}
	}

	/// <summary>
	/// A short-cut key was pressed on the sheet.
	/// </summary>
	public class ShortCutNotifyEventArgs : EventArgs
	{
		private readonly Position _position;

		/// <summary>
		/// Creates the data of a short-cut pressed on <paramref name="position"/>.
		/// </summary>
		public ShortCutNotifyEventArgs(Position position, KeyAction[] keyActions)
		{
			_position = position;
		}

		/// <summary>Active cell when the key was pressed.</summary>
		public Position Position
		{
			get { return _position; }
		}
	}
}
