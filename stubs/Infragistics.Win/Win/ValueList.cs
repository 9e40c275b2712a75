// Stand-in for the Infragistics grid (Infragistics.Win), written from the callers in part 006.
namespace Infragistics.Win
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Globalization;
	using System.Linq;

	/// <summary>
	/// A list of (data value, display text) pairs that a drop-down cell offers.
	/// </summary>
	public interface IValueList
	{
		/// <summary>
		/// The item whose data value equals <paramref name="dataValue"/>, or null.
		/// </summary>
		ValueListItem FindByDataValue(object dataValue);

		/// <summary>
		/// The first item whose display text is <paramref name="text"/>, or null.
		/// </summary>
		ValueListItem FindByText(string text);

		/// <summary>
		/// The items in list order.
		/// </summary>
		IEnumerable<ValueListItem> GetItems();
	}

	/// <summary>
	/// One entry of a <see cref="ValueList"/>.
	/// </summary>
	public class ValueListItem
	{
		private string displayText;

		public ValueListItem(object dataValue)
		{
			this.DataValue = dataValue;
		}

		public ValueListItem(object dataValue, string displayText)
		{
			this.DataValue = dataValue;
			this.displayText = displayText;
		}

		/// <summary>
		/// The value a cell takes when the item is chosen.
		/// </summary>
		public object DataValue { get; set; }

		/// <summary>
		/// The text shown for the item; the data value's text when none was given.
		/// </summary>
		public string DisplayText
		{
			get { return this.displayText ?? Convert.ToString(this.DataValue, CultureInfo.CurrentCulture); }
			set { this.displayText = value; }
		}

		public override string ToString()
		{
			return this.DisplayText;
		}

		/// <summary>
		/// Whether the item stands for <paramref name="value"/>: equal values, or an enum and an integer of the same number.
		/// </summary>
		internal bool HasValue(object value)
		{
			if (Equals(this.DataValue, value)) return true;
			if (this.DataValue == null || value == null) return false;
			return IsIntegral(this.DataValue) && IsIntegral(value)
				&& Convert.ToInt64(this.DataValue, CultureInfo.InvariantCulture) == Convert.ToInt64(value, CultureInfo.InvariantCulture);
		}

		private static bool IsIntegral(object value)
		{
			switch (Type.GetTypeCode(value.GetType()))
			{
				case TypeCode.SByte:
				case TypeCode.Byte:
				case TypeCode.Int16:
				case TypeCode.UInt16:
				case TypeCode.Int32:
				case TypeCode.UInt32:
				case TypeCode.Int64:
					return true;
				default:
					return false;
			}
		}
	}

	/// <summary>
	/// The items of a <see cref="ValueList"/>.
	/// </summary>
	public class ValueListItemsCollection : IEnumerable<ValueListItem>
	{
		private readonly List<ValueListItem> items = new List<ValueListItem>();

		public int Count => this.items.Count;

		public ValueListItem this[int index] => this.items[index];

		public ValueListItem Add(ValueListItem item)
		{
			this.items.Add(item);
			return item;
		}

		public void AddRange(IEnumerable<ValueListItem> items)
		{
			foreach (var item in items)
			{
				this.Add(item);
			}
		}

		public void Clear()
		{
			this.items.Clear();
		}

		public void Remove(ValueListItem item)
		{
			this.items.Remove(item);
		}

		public void RemoveAt(int index)
		{
			this.items.RemoveAt(index);
		}

		public IEnumerator<ValueListItem> GetEnumerator()
		{
			return this.items.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// The drop-down content of a column or cell.
	/// </summary>
	public class ValueList : IValueList
	{
		public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();

		/// <summary>
		/// Height of one drop-down item in pixels; 0 keeps the default.
		/// </summary>
		public int ItemHeight { get; set; }

		/// <summary>
		/// A copy with copies of the items, so changes to it leave this list as it is.
		/// </summary>
		public ValueList Clone()
		{
			var copy = new ValueList { ItemHeight = this.ItemHeight };
			copy.ValueListItems.AddRange(this.ValueListItems.Select(i => new ValueListItem(i.DataValue, i.DisplayText)));
			return copy;
		}

		public ValueListItem FindByDataValue(object dataValue)
		{
			return this.ValueListItems.FirstOrDefault(i => Equals(i.DataValue, dataValue))
				?? this.ValueListItems.FirstOrDefault(i => i.HasValue(dataValue));
		}

		public ValueListItem FindByText(string text)
		{
			return this.ValueListItems.FirstOrDefault(i => string.Equals(i.DisplayText, text, StringComparison.CurrentCulture));
		}

		public IEnumerable<ValueListItem> GetItems()
		{
			return this.ValueListItems;
		}
	}
}
