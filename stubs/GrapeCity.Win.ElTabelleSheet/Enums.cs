// Stand-in for GrapeCity ElTabelleSheet: the enumerations the callers use.
namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// Order of a sort key. Callers spell the same orders in two ways (Asc/Ascending,
	/// Desc/Descending, None/Unsorted), so the short names are aliases of the long ones.
	/// </summary>
	public enum SortOrder
	{
		/// <summary>The key is not sorted; rows keep their order for it.</summary>
		None = 0,
		/// <summary>Smallest value first.</summary>
		Ascending = 1,
		/// <summary>Largest value first.</summary>
		Descending = 2,
		/// <summary>Same as <see cref="Ascending"/>.</summary>
		Asc = Ascending,
		/// <summary>Same as <see cref="Descending"/>.</summary>
		Desc = Descending,
		/// <summary>Same as <see cref="None"/>.</summary>
		Unsorted = None,
	}

	/// <summary>
	/// Part of a sheet that a point falls in.
	/// </summary>
	public enum SheetArea
	{
		/// <summary>Outside every part (scroll bars, empty space).</summary>
		None,
		/// <summary>The body cells.</summary>
		Cells,
		/// <summary>The column headers above the cells.</summary>
		ColumnHeaders,
		/// <summary>The row headers left of the cells.</summary>
		RowHeaders,
		/// <summary>The corner where column and row headers meet.</summary>
		CornerHeaders,
	}

	/// <summary>
	/// What a copy, clear or clipboard transfer carries.
	/// </summary>
	public enum DataTransferMode
	{
		/// <summary>Values and cell settings (editor, enabled, lock, colour, tag).</summary>
		Normal,
		/// <summary>Same as <see cref="Normal"/>.</summary>
		All,
		/// <summary>Same as <see cref="Normal"/>.</summary>
		CopyMode,
		/// <summary>Only the values.</summary>
		Value,
		/// <summary>Same as <see cref="Value"/>.</summary>
		ValueOnly,
		/// <summary>Same as <see cref="Value"/> (the stand-in has no formulas).</summary>
		ValuesAndFormulas,
		/// <summary>The values, turned into their display text.</summary>
		CopyValueAsText,
		/// <summary>The cell settings without the values.</summary>
		NoValue,
		/// <summary>Only notes; the stand-in keeps no cell notes, so nothing is carried.</summary>
		Note,
	}

	/// <summary>
	/// Shape of a <see cref="Range"/>.
	/// </summary>
	public enum RangeStyle
	{
		/// <summary>A block of cells.</summary>
		Cells,
		/// <summary>Whole rows.</summary>
		Row,
		/// <summary>Whole columns.</summary>
		Column,
	}

	/// <summary>
	/// Which blocks <see cref="Sheet.GetBlocks"/> returns.
	/// </summary>
	public enum BlocksType
	{
		/// <summary>The selected blocks as selected.</summary>
		Selection,
		/// <summary>Same as <see cref="Selection"/>.</summary>
		Selections,
		/// <summary>The blocks selected as whole rows.</summary>
		Row,
		/// <summary>The blocks selected as whole columns.</summary>
		Column,
	}

	/// <summary>
	/// Which piece of a cell <see cref="Sheet.GetCellInfo(Position, CellInfo)"/> reads or writes.
	/// </summary>
	public enum CellInfo
	{
		/// <summary>The value.</summary>
		Value,
		/// <summary>The display text.</summary>
		Text,
		/// <summary>The editor that applies to the cell.</summary>
		Editor,
		/// <summary>Same as <see cref="Editor"/>.</summary>
		EditorObject = Editor,
		/// <summary>Same as <see cref="Editor"/>.</summary>
		InputMode = Editor,
	}

	/// <summary>
	/// Kind of a <see cref="Sheet.CellNotify"/> notification.
	/// </summary>
	public enum CellNotifyEvents
	{
		/// <summary>A mouse button went down on a cell.</summary>
		MouseDown,
		/// <summary>A character key started editing a cell directly.</summary>
		DirectEditKeyDown,
		/// <summary>A key was released in a cell editor.</summary>
		KeyUp,
		/// <summary>A drop-down is about to open; <see cref="DropOpenEventArgs"/> can cancel it.</summary>
		DropOpen,
		/// <summary>The text being committed is not valid for the editor; see <see cref="InvalidEventArgs"/>.</summary>
		Invalid,
	}

	/// <summary>
	/// Whether an editor shows its drop-down button.
	/// </summary>
	public enum Visibility
	{
		/// <summary>The drop-down can be opened.</summary>
		Always,
		/// <summary>The drop-down is not shown.</summary>
		Never,
	}

	/// <summary>
	/// Step of a clipboard operation reported by <see cref="Sheet.ClippingData"/>.
	/// </summary>
	public enum ClippingAction
	{
		/// <summary>Cut was asked for.</summary>
		Cut,
		/// <summary>Copy was asked for.</summary>
		Copy,
		/// <summary>Paste was asked for.</summary>
		Paste,
		/// <summary>The copied cells are about to be put on the clipboard.</summary>
		Copying,
		/// <summary>The clipboard text is about to be written into the cells.</summary>
		Pasting,
	}

	/// <summary>
	/// Action of a <see cref="ShortCut"/>.
	/// </summary>
	public enum KeyAction
	{
		/// <summary>Commit the edit and move to the next row.</summary>
		NextRow,
		/// <summary>Commit the edit and move to the previous row.</summary>
		PrevRow,
		/// <summary>Commit the edit and stay on the cell.</summary>
		EditLeave,
		/// <summary>Start editing the active cell.</summary>
		EditEnter,
		/// <summary>Drop the edit and keep the old value.</summary>
		CancelEdit,
	}

	/// <summary>
	/// Horizontal alignment of cell text.
	/// </summary>
	public enum AlignHorizontal
	{
		/// <summary>Left for text, right for numbers.</summary>
		NotSet,
		/// <summary>Left.</summary>
		Left,
		/// <summary>Centre.</summary>
		Center,
		/// <summary>Right.</summary>
		Right,
	}
}
