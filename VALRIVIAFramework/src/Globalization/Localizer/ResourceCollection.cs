using System;
using VALRIVIA.Framework.Collections;

namespace VALRIVIA.Framework.Globalization.Localizer
{
	/// <summary>
	/// リソースのエンティティのコレクションです。
	/// </summary>
	[Serializable]
	public class ResourceCollection : GenericCollection<ResourceEntity>
	{
		/// <summary>
		/// キーが一致するエンティティを取得します。
		/// </summary>
		/// <remarks>
		/// A binary search: the collection must be sorted (<see cref="System.Collections.Generic.List{T}.Sort()"/>)
		/// after its last change.
		/// </remarks>
		/// <param name="key">キーを持つエンティティ</param>
		/// <returns>一致したエンティティ。無い場合は null。</returns>
		public ResourceEntity GetResourceEntity(ResourceEntity key)
		{
			int index = this.BinarySearch(key);
			return index >= 0 ? this[index] : null;
		}
	}
}
