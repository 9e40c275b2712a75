using System;
using VALRIVIA.Framework.Collections;
using VALRIVIA.Framework.Globalization.Localizer;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class GenericCollectionTests
	{
		public class Item : IComparable<Item>, ICloneable
		{
			public string Name { get; set; }

			public int CompareTo(Item other)
			{
				return string.CompareOrdinal(Name, other.Name);
			}

			public object Clone()
			{
				return new Item { Name = Name };
			}
		}

		public class ItemCollection : GenericCollection<Item>
		{
			public int CountThroughList()
			{
				return List.Count;
			}
		}

		private static ItemCollection Make(params string[] names)
		{
			var collection = new ItemCollection();
			foreach (string name in names)
			{
				collection.Add(new Item { Name = name });
			}
			return collection;
		}

		[Fact]
		public void SortsAndFindsByBinarySearch()
		{
			ItemCollection collection = Make("c", "a", "d", "b");
			collection.Sort();

			Assert.Equal(new[] { "a", "b", "c", "d" }, collection.ConvertAll(x => x.Name).ToArray());
			Assert.Equal(2, collection.BinarySearch(new Item { Name = "c" }));
			Assert.True(collection.BinarySearch(new Item { Name = "bb" }) < 0);
			Assert.Equal("b", collection.Find(x => x.Name == "b").Name);
			Assert.Equal(new[] { "b", "c" }, collection.GetRange(1, 2).ConvertAll(x => x.Name).ToArray());
			Assert.Equal(4, collection.CountThroughList());
		}

		[Fact]
		public void CloneKeepsTheTypeAndCopiesTheElements()
		{
			ItemCollection collection = Make("x", "y");

			var copy = Assert.IsType<ItemCollection>(((ICloneable)collection).Clone());
			Assert.Equal(new[] { "x", "y" }, copy.ConvertAll(x => x.Name).ToArray());
			Assert.NotSame(collection[0], copy[0]);

			copy[0].Name = "changed";
			copy.RemoveAt(1);
			Assert.Equal("x", collection[0].Name);
			Assert.Equal(2, collection.Count);
		}

		[Fact]
		public void ResourceLookupNeedsTheWholeKey()
		{
			var resource = new ResourceCollection
			{
				new ResourceEntity("MainForm", "OkButton") { Text = "OK" },
				new ResourceEntity("MainForm", "List", "H0", null) { Text = "Name" },
				new ResourceEntity(101) { Text = "Saved." },
				new ResourceEntity("MainForm", "*") { Text = "Ready" }
			};
			resource.Sort();

			Assert.Equal("OK", resource.GetResourceEntity(new ResourceEntity("mainform", "okbutton")).Text);
			// A missing row and an empty row are the same key.
			Assert.Equal("Name", resource.GetResourceEntity(new ResourceEntity("MainForm", "List", "H0", string.Empty)).Text);
			Assert.Equal("Saved.", resource.GetResourceEntity(new ResourceEntity(101)).Text);
			Assert.Equal("Ready", resource.GetResourceEntity(new ResourceEntity("MainForm", "*")).Text);
			Assert.Null(resource.GetResourceEntity(new ResourceEntity(102)));
			Assert.Null(resource.GetResourceEntity(new ResourceEntity("MainForm", "List")));
		}
	}
}
