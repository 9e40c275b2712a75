using System;
using System.Collections;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Represents a collection of Options.
	/// </summary>
	public class OptionCollection : ArrayList
	{
		private bool _transmitBinary;

		/// <summary>
		/// Gets the Option with the specified OptionCode from the OptionCollection.
		/// </summary>
		public Option this[OptionCode code] {
			get {
				// Matches by code only, through IndexOf, so the probe Option's state and
				// sub-option do not matter.
				int index = IndexOf(new Option(code));
				if (index > -1) {
					return this[index];
				}

				return null;
			}

			set {
				int index = IndexOf(new Option(code));
				if (index > -1) {
					// Setting a code that is not present does nothing; it does not add the option.
					this[index] = value;
				}
			}
		}

		/// <summary>
		/// Gets the Option at the specified index from the OptionCollection.
		/// </summary>
		public new Option this[int index] {
			get {
				return (Option)base[index];
			}

			set {
				base[index] = value;
			}
		}

		public bool TransmitBinary {
			get {
				return this._transmitBinary;
			}
		}

		/// <summary>
		/// Adds an Option to the end of the OptionCollection.
		/// </summary>
		public new int Add(Option value)
		{
			return base.Add(value);
		}

		/// <summary>
		/// Adds a range of Options to the end of the OptionCollection.
		/// </summary>
		public new void AddRange(Option[] items)
		{
			base.AddRange(items);
		}

		/// <summary>
		/// Determines whether an Option is in the OptionCollection.
		/// </summary>
		public new bool Contains(Option value)
		{
			return base.Contains(value);
		}

		/// <summary>
		/// Copies the entire OptionCollection object to a compatible one-dimensional array, starting at the specified index of the target array.
		/// </summary>
		public new void CopyTo(Option[] array, int index)
		{
			base.CopyTo(array, index);
		}

		/// <summary>
		/// Searches for the specified Direction and returns the zero-based index of the first occurrence within the entire OptionCollection.
		/// </summary>
		public int IndexOf(Option value)
		{
			for (int i = 0; i <= Count - 1; i++) {
				if (this[i].Code.Equals(value.Code)) {
					return i;
				}
			}

			return -1;
		}

		/// <summary>
		/// Inserts an Option into the OptionCollection at the specified index.
		/// </summary>
		public new void Insert(int index, Option value)
		{
			base.Insert(index, value);
		}

		/// <summary>
		/// Removes the first occurrence of a specific Option from the OptionCollection.
		/// </summary>
		public new void Remove(Option value)
		{
			// Uses ArrayList's default equality, which is reference equality, unlike IndexOf's
			// match by code.
			base.Remove(value);
		}
	}
}
