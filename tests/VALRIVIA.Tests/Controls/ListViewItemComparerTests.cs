using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	public class ListViewItemComparerTests
	{
		[Fact]
		public void SortsColumnsByTheirCompareTypeAndOrder()
		{
			var low = new ListViewItem(new[] { "b", "-2000000000" });
			var high = new ListViewItem(new[] { "a", "2000000000" });

			// Without per-column entries every column is sortable.
			var comparer = new ListViewItemComparer();
			Assert.True(comparer.Compare(low, high) > 0);

			// Far-apart numbers keep their order; clicking the same column again reverses it.
			comparer = new ListViewItemComparer(1, SortOrder.Ascending, CompareTypes.Integer);
			Assert.True(comparer.Compare(low, high) < 0);
			comparer.ColumnIndex = 1;
			Assert.True(comparer.Compare(low, high) > 0);

			comparer.Items.AddRange(new[] { CompareTypes.String, CompareTypes.None });
			Assert.Equal(0, comparer.Compare(low, high));
		}
	}
}
