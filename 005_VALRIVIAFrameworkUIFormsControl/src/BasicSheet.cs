/*
 * Concrete sheet and workbook classes. The sheet clones itself by saving to a memory stream and
 * loading that stream into a new BasicSheet, so the copy holds only what Save writes.
 */
using System;
using System.ComponentModel;
using System.IO;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 基本シートコントロールを表します。
	/// </summary>
	[LicenseProvider(typeof(LicenseProvider))]
	public class BasicSheet : AbstractSheet, ICloneable
	{
		#region ICloneable メンバ

		protected object ShallowClone()
		{
			using (MemoryStream memIo = new MemoryStream())
			{
				Save(memIo);
				// Rewinds the stream so Load reads from the start of what Save just wrote.
				memIo.Position = 0;

				BasicSheet item = new BasicSheet();
				item.Load(memIo);
				return item;
			}
		}

		public BasicSheet Clone()
		{
			return (BasicSheet)ShallowClone();
		}

		object ICloneable.Clone()
		{
			return ShallowClone();
		}

		#endregion
	}

	/// <summary>
	/// 基本ワークブックコントロールを表します。
	/// </summary>
	[LicenseProvider(typeof(LicenseProvider))]
	public class BasicWorkBook : AbstractWorkBook
	{
	}
}
