// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// The values are those the callers use; a Default value stands for "not set here, take the next level up".
namespace Infragistics.Win.UltraWinGrid
{
	using System;

	/// <summary>
	/// What the user may do with a cell, from most to least free; the strictest of column, row and cell wins.
	/// </summary>
	public enum Activation
	{
		/// <summary>The cell can be activated and edited.</summary>
		AllowEdit,
		/// <summary>The cell can be activated and its text selected, not edited.</summary>
		ActivateOnly,
		/// <summary>The cell can be activated, not edited.</summary>
		NoEdit,
		/// <summary>The cell cannot be activated and shows greyed.</summary>
		Disabled,
	}

	public enum CellClickAction
	{
		Default,
		Edit,
		CellSelect,
		RowSelect,
		EditAndSelectText,
	}

	public enum CellDisplayStyle
	{
		Default,
		PlainText,
		FullEditorDisplay,
		FormattedText,
		FullEditing,
	}

	/// <summary>
	/// Editing style of a column or cell.
	/// </summary>
	public enum ColumnStyle
	{
		Default,
		Edit,
		CheckBox,
		DropDown,
		DropDownList,
		DropDownValidate,
		Integer,
		IntegerNonNegative,
		IntegerPositive,
		IntegerWithSpin,
		IntegerNonNegativeWithSpin,
		IntegerPositiveWithSpin,
		Double,
		DoubleNonNegative,
		DoublePositive,
		DoubleWithSpin,
		DoubleNonNegativeWithSpin,
		DoublePositiveWithSpin,
		Decimal,
		MaskedEdit,
		Time,
	}

	public enum SelectType
	{
		Default,
		None,
		Single,
		Extended,
	}

	public enum AllowColMoving
	{
		Default,
		NotAllowed,
		WithinBand,
	}

	public enum AllowColSwapping
	{
		Default,
		NotAllowed,
		WithinBand,
	}

	public enum AllowColSizing
	{
		Default,
		None,
		Free,
		Synchronized,
	}

	/// <summary>
	/// Clipboard operations on several selected cells.
	/// </summary>
	[Flags]
	public enum AllowMultiCellOperation
	{
		Default = 0,
		Copy = 1,
		Paste = 2,
		Cut = 4,
	}

	public enum RowSizing
	{
		Default,
		Fixed,
		Free,
	}

	public enum RowSizingArea
	{
		Default,
		RowSelectorsOnly,
		RowBordersOnly,
		EntireRow,
	}

	public enum RowSelectorHeaderStyle
	{
		Default,
		SeparateElement,
		ExtendFirstColumn,
		ColumnChooserButton,
	}

	/// <summary>
	/// Number shown in the row selector: none, the row's index or its visible index (both 1-based).
	/// </summary>
	public enum RowSelectorNumberStyle
	{
		None,
		RowIndex,
		VisibleIndex,
	}

	public enum RowLayoutStyle
	{
		None,
		GroupLayout,
		ColumnLayout,
	}

	public enum RowLayoutColumnInfoContext
	{
		Column,
		Group,
	}

	public enum RowLayoutSizing
	{
		Default,
		None,
		Horizontal,
	}

	public enum LabelPosition
	{
		Default,
		None,
	}

	public enum FixedHeaderIndicator
	{
		Default,
		Button,
		None,
	}

	public enum MergedCellStyle
	{
		Default,
		Always,
		Never,
	}

	public enum MergedCellEvaluationType
	{
		Default,
		MergeSameText,
	}

	public enum MergedCellContentArea
	{
		Default,
		VisibleRect,
	}

	public enum ScrollBounds
	{
		ScrollToLastItem,
		ScrollToFill,
	}

	public enum ScrollStyle
	{
		Default,
		Immediate,
	}

	public enum ViewStyle
	{
		Default,
		SingleBand,
	}

	public enum TipStyle
	{
		Default,
		Show,
		Hide,
	}

	public enum AutoFitStyle
	{
		None,
		ExtendLastColumn,
	}

	public enum CardStyle
	{
		Default,
		MergedLabels,
		StandardLabels,
	}

	public enum CardScrollbars
	{
		Default,
		None,
	}

	public enum FilterUIType
	{
		Default,
		FilterRow,
		HeaderIcons,
	}

	public enum ColumnAutoSizeMode
	{
		Default,
		AllRowsInBand,
	}

	/// <summary>
	/// Sort state of a column; setting it sorts the rows.
	/// </summary>
	public enum SortIndicator
	{
		None,
		Ascending,
		Descending,
	}

	public enum SortDirection
	{
		None,
		Ascending,
		Descending,
	}

	/// <summary>
	/// Which rows an automatic column width takes into account.
	/// </summary>
	public enum PerformAutoSizeType
	{
		None,
		VisibleRows,
	}

	public enum GridRowType
	{
		DataRow,
	}

	public enum ErrorType
	{
		MultiCellOperation,
	}

	public enum MultiCellOperation
	{
		Copy,
		Paste,
	}

	/// <summary>
	/// Actions that <see cref="UltraGridBase.PerformAction(UltraGridAction)"/> runs.
	/// </summary>
	public enum UltraGridAction
	{
		ExitEditMode,
		EnterEditMode,
		CommitRow,
		AboveCell,
		BelowCell,
		ToggleDropdown,
		ShowDropDown,
	}

	/// <summary>
	/// State bits of the grid.
	/// </summary>
	[Flags]
	public enum UltraGridState
	{
		None = 0,
		InEditMode = 1,
	}

	/// <summary>
	/// Which row <see cref="UltraGridBase.GetRow(ChildRow)"/> returns.
	/// </summary>
	public enum ChildRow
	{
		First,
	}
}
