/*
 * Holds a sheet and the ranges selected on it for a drop. It also acts as an IComparer that can
 * order Range objects by their top row.
 */
using System;
using System.Collections;
using GrapeCity.Win.ElTabelleSheet;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ドロップ選択情報を格納するクラスです。
	/// </summary>
	public class DragDropRangeItem : IComparer
	{
		#region メンバ変数の宣言
		Sheet _sheet;
		Range[] _range;
		#endregion

		#region プロパティの定義
		/// <summary>
		/// シートを取得します。
		/// </summary>
		public Sheet Sheet
		{
			get
			{
				return _sheet;
			}
		}

		/// <summary>
		/// 選択範囲を取得します。
		/// </summary>
		public Range[] Range
		{
			get
			{
				return _range;
			}
		}
		#endregion

		#region コンストラクタ
		internal DragDropRangeItem( Sheet sheet, Range[] range )
		{
			_sheet = sheet;
			_range = range;
		}
		#endregion

		#region IComparer メンバ
		public int Compare( object x, object y )
		{
			// Both arguments are cast to Range, so any other type throws InvalidCastException. For
			// example, TopRow 2 against TopRow 5 returns -3, which puts the first range ahead.
			return ( (Range)x ).TopRow - ( (Range)y).TopRow;
		}
		#endregion
	}
}
