// Stand-in for the Infragistics grid (Infragistics.Win), written from the callers in part 006.
namespace Infragistics.Win
{
	using System.Drawing;
	using Infragistics.Win.UltraWinGrid;

	/// <summary>
	/// The editor of a grid column. While a cell is edited, <see cref="Value"/> is the value being typed or
	/// picked, which the cell takes when edit mode ends.
	/// </summary>
	public abstract class EmbeddableEditorBase
	{
		/// <summary>
		/// The cell the editor was last handed out for (<see cref="UltraGridCell.EditorResolved"/>).
		/// </summary>
		internal UltraGridCell Cell { get; set; }

		/// <summary>
		/// The owner the editor was made for.
		/// </summary>
		public object DefaultOwner { get; internal set; }

		/// <summary>
		/// The edited value while the cell is in edit mode, else the cell's value.
		/// </summary>
		public object Value
		{
			get
			{
				if (this.Cell == null) return null;
				return this.Cell.IsInEditMode ? this.Cell.Grid.EditValue : this.Cell.Value;
			}

			set
			{
				if (this.Cell == null) return;
				if (this.Cell.IsInEditMode)
				{
					this.Cell.Grid.SetEditValue(value, false);
				}
				else
				{
					this.Cell.Value = value;
				}
			}
		}

		/// <summary>
		/// Runs <paramref name="action"/> on the grid of the editor's cell.
		/// </summary>
		public bool PerformAction(UltraGridAction action)
		{
			return this.Cell?.Grid != null && this.Cell.Grid.PerformAction(action);
		}

		/// <summary>
		/// A copy of this editor for <paramref name="owner"/>.
		/// </summary>
		public EmbeddableEditorBase Clone(object owner)
		{
			var copy = (EmbeddableEditorBase)this.MemberwiseClone();
			copy.Cell = null;
			copy.DefaultOwner = owner;
			return copy;
		}
	}

	/// <summary>
	/// Editor of check-box cells; it may show a caption beside the box.
	/// </summary>
	public class CheckEditor : EmbeddableEditorBase
	{
		/// <summary>
		/// Caption shown beside the box.
		/// </summary>
		public string Text { get; set; }

		/// <summary>
		/// Where the box sits in the cell.
		/// </summary>
		public ContentAlignment CheckAlign { get; set; } = ContentAlignment.MiddleCenter;
	}

	/// <summary>
	/// Editor of text, number and list cells.
	/// </summary>
	internal sealed class CellTextEditor : EmbeddableEditorBase
	{
	}
}
