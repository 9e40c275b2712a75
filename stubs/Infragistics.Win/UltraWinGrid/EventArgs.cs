// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.ComponentModel;

	public delegate void CellEventHandler(object sender, CellEventArgs e);

	public delegate void CancelableCellEventHandler(object sender, CancelableCellEventArgs e);

	public delegate void BeforeCellUpdateEventHandler(object sender, BeforeCellUpdateEventArgs e);

	public delegate void InitializeRowEventHandler(object sender, InitializeRowEventArgs e);

	public delegate void ClickCellEventHandler(object sender, ClickCellEventArgs e);

	public delegate void DoubleClickCellEventHandler(object sender, DoubleClickCellEventArgs e);

	public delegate void BeforeSelectChangeEventHandler(object sender, BeforeSelectChangeEventArgs e);

	public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);

	public delegate void BeforeExitEditModeEventHandler(object sender, BeforeExitEditModeEventArgs e);

	public delegate void CellDataErrorEventHandler(object sender, CellDataErrorEventArgs e);

	public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);

	public delegate void BandEventHandler(object sender, BandEventArgs e);

	/// <summary>
	/// Data of an event about one cell.
	/// </summary>
	public class CellEventArgs : EventArgs
	{
		public CellEventArgs(UltraGridCell cell)
		{
			this.Cell = cell;
		}

		public UltraGridCell Cell { get; }
	}

	/// <summary>
	/// Data of a cancelable event about one cell.
	/// </summary>
	public class CancelableCellEventArgs : CancelEventArgs
	{
		public CancelableCellEventArgs(UltraGridCell cell)
		{
			this.Cell = cell;
		}

		public UltraGridCell Cell { get; }
	}

	/// <summary>
	/// Raised before a cell takes a new value; <see cref="NewValue"/> is already of the column's type.
	/// Cancel keeps the old value.
	/// </summary>
	public class BeforeCellUpdateEventArgs : CancelableCellEventArgs
	{
		public BeforeCellUpdateEventArgs(UltraGridCell cell, object newValue)
			: base(cell)
		{
			this.NewValue = newValue;
		}

		public object NewValue { get; }
	}

	/// <summary>
	/// Raised when a row is made from its list item (<see cref="ReInitialize"/> false) and when the grid
	/// reads the item again after the list reported a change (true).
	/// </summary>
	public class InitializeRowEventArgs : EventArgs
	{
		public InitializeRowEventArgs(UltraGridRow row, bool reInitialize)
		{
			this.Row = row;
			this.ReInitialize = reInitialize;
		}

		public UltraGridRow Row { get; }

		public bool ReInitialize { get; }
	}

	public class ClickCellEventArgs : CellEventArgs
	{
		public ClickCellEventArgs(UltraGridCell cell)
			: base(cell)
		{
		}
	}

	public class DoubleClickCellEventArgs : CellEventArgs
	{
		public DoubleClickCellEventArgs(UltraGridCell cell)
			: base(cell)
		{
		}
	}

	/// <summary>
	/// Raised before the selection changes; <see cref="NewSelections"/> holds the selection to be.
	/// </summary>
	public class BeforeSelectChangeEventArgs : CancelEventArgs
	{
		public BeforeSelectChangeEventArgs(Selected newSelections)
		{
			this.NewSelections = newSelections;
		}

		public Selected NewSelections { get; }
	}

	public class AfterSelectChangeEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Raised before a cell leaves edit mode; cancel keeps it in edit mode.
	/// </summary>
	public class BeforeExitEditModeEventArgs : CancelEventArgs
	{
		public BeforeExitEditModeEventArgs(bool cancellingEditOperation)
		{
			this.CancellingEditOperation = cancellingEditOperation;
		}

		/// <summary>
		/// True when the edit is being thrown away (not committed).
		/// </summary>
		public bool CancellingEditOperation { get; }
	}

	/// <summary>
	/// Raised when the edited text cannot become a value of the column (wrong type, out of range).
	/// </summary>
	public class CellDataErrorEventArgs : EventArgs
	{
		public CellDataErrorEventArgs(bool forceExit)
		{
			this.ForceExit = forceExit;
		}

		/// <summary>
		/// True when edit mode ends whatever the handler says.
		/// </summary>
		public bool ForceExit { get; }

		/// <summary>
		/// Whether the cell stays in edit mode (the default); false throws the edit away.
		/// </summary>
		public bool StayInEditMode { get; set; } = true;

		/// <summary>
		/// Whether the grid raises <see cref="UltraGridBase.Error"/> and shows the error text.
		/// </summary>
		public bool RaiseErrorEvent { get; set; } = true;
	}

	/// <summary>
	/// What went wrong in a clipboard operation on several cells.
	/// </summary>
	public class MultiCellOperationErrorInfo
	{
		public MultiCellOperationErrorInfo(MultiCellOperation operation)
		{
			this.Operation = operation;
		}

		public MultiCellOperation Operation { get; }
	}

	/// <summary>
	/// Raised on an error; cancel keeps the grid from showing it.
	/// </summary>
	public class ErrorEventArgs : CancelEventArgs
	{
		public ErrorEventArgs(ErrorType errorType, MultiCellOperationErrorInfo multiCellOperationErrorInfo)
		{
			this.ErrorType = errorType;
			this.MultiCellOperationErrorInfo = multiCellOperationErrorInfo;
		}

		public ErrorType ErrorType { get; }

		public MultiCellOperationErrorInfo MultiCellOperationErrorInfo { get; }
	}

	public class BandEventArgs : EventArgs
	{
	}
}
