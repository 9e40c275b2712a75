// Stand-in for the Infragistics grid (Infragistics.Shared), written from the callers in part 006.
namespace Infragistics.Shared
{
	/// <summary>
	/// Base of the grid's keyed objects (columns); callers cast a column to it to read its key.
	/// </summary>
	public abstract class KeyedSubObjectBase
	{
		/// <summary>
		/// The key that names the object in its collection.
		/// </summary>
		public string Key { get; set; }

		protected KeyedSubObjectBase(string key)
		{
			this.Key = key;
		}

		public override string ToString()
		{
			return this.Key ?? base.ToString();
		}
	}
}
