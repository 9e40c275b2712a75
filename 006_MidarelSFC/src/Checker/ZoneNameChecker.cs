/*
 * Validates the zone-name lists of the active settings type, checking floor, monthly-report
 * tenant, tenant and area names in that order and throwing InadequateInputGridException at the
 * first bad entry. Before each throw, the grid view's Type is set to the list being checked, and
 * the exception then names a column and the entry's row index. SDCI settings check floor names
 * only, and other types get no checks.
 */
using system = System;
using text = System.Text;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
using Midarel.Entity;
using VALRIVIA.Framework.Collections;
using ui = Midarel.SFC.UI;
using Midarel.SFC.UI.Forms.Control;
using ug = Infragistics.Win.UltraWinGrid;
using System.Linq;
using MessageID = Midarel.SFC.MessageID;

namespace Midarel.SFC.Checker {
	/// <summary>
	/// 部屋名称設定入力チェッククラス
	/// </summary>
	public class ZoneNameChecker : AbstractChecker {

		/// <summary>
		/// グリッドビュー
		/// </summary>
		protected ZoneNameGridView GridView {
			// The cast assumes the checker was built with a ZoneNameGridView; any other grid view
			// makes this getter throw InvalidCastException.
			get { return (ZoneNameGridView)base.GridView; }
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="gridView">グリッドビュー</param>
		/// <param name="settings">設定</param>
		public ZoneNameChecker(AbstractGridView gridView, Settings settings)
			: base(gridView, settings) {
		}

		/// <summary>
		/// 入力チェック
		/// </summary>
		public override void InputCheck() {
			// 設定ファイルタイプによってチェック処理を変更する
			//----------------------------------
			// [手元リモコン]
			//----------------------------------
			if (Settings.IsTouchScreenSeries()) {
				// フロア名称
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor);
				// テナント名称(月次集計対象フロア名称)
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.MonthlyReportTenants, ZoneNameItems.MonthlyReportTenant);
				// テナント名称(設定ファイルタイプにより名称を使い分ける)
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.TenantNames, ZoneNameItems.Tenant);
				// 部屋名称
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.AreaNames, ZoneNameItems.Area);
				// Returning keeps a setting that also matches a later predicate from being checked
				// again.
				return;
			}
			//----------------------------------
			// [準拠シリーズ]
			//----------------------------------
			if (Settings.IsCompliantSeries()) {
				// フロア名称
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor);
				// テナント名称(月次集計対象フロア名称)
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.MonthlyReportTenants, ZoneNameItems.MonthlyReportTenant);
				// テナント名称(設定ファイルタイプにより名称を使い分ける)
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.TenantNames, ZoneNameItems.Tenant);
				// 部屋名称
				this.CheckZoneNameSetting(Settings.ZoneNameSetting.AreaNames, ZoneNameItems.Area);
				return;
			}
			//----------------------------------
			// [SDCI]
			//----------------------------------
			if (Settings.IsSDCI()) {
				// SDCI settings validate floor names only.
				CheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor);
			}
		}

		/// <summary>
		/// ゾーン名称設定チェック
		/// </summary>
		/// <param name="zoneNames">ゾーン名称</param>
		/// <param name="zoneType">ゾーン種別</param>
		private void CheckZoneNameSetting(ZoneNameCollection zoneNames, ZoneNameItems zoneType) {
			// An empty collection passes without any check.
			for (int i = 0; i <= zoneNames.Count - 1; i++) {
				ZoneNameEntity zoneName = zoneNames[i];
				// Each entry is checked in turn for a required name, excluded characters, a
				// tenant's monthly-report selection and a duplicate No, and message numbers are
				// one-based (i + 1).
				if (string.IsNullOrEmpty(zoneName.Name)) {
					// Type is set before the exception is built, so the Name column caption read
					// next comes from the grid view set to this list.
					this.GridView.Type = zoneType;
					throw new InadequateInputGridException(
							this.GetMessage(
								MessageID.MESSAGE_DEC_ERR_REQUIERED,
								new object[] { this.Grid.GetColumn("Name").Header.Caption, (i + 1) }
							),
							this.Grid,
							"Name",
							i
					);
				}
				if (StringUtility.HasExclusionCharacter(
					SystemDefault.ExclusionString,
					zoneName.Name,
					Settings.SystemType
				)) {
					this.GridView.Type = zoneType;
					// For i = 2 this produces the grid view's zone-name text followed by " No3".
					string message = string.Format("{0} No{1}", this.GridView.ZoneNameText, (i + 1));
					throw new InadequateInputGridException(
						this.GetMessage(
							MessageID.MESSAGE_DEC_ERR_INVALID_CHAR,
							new object[] { message }
						),
						this.Grid,
						"Name",
						i
					);
				}
				// Only tenant entries must have a monthly-report tenant chosen, and 0 is treated
				// as no selection.
				if (zoneType == ZoneNameItems.Tenant && zoneName.MonthlyReportTenantNo == 0) {
					this.GridView.Type = zoneType;
					throw new InadequateInputGridException(
						this.GetMessage(MessageID.MESSAGE_DEC_ERR_SELECTE_REQUIRED_MONTHLY_REPORT_TENANTE),
						this.Grid,
						"MonthlyReportTenantNo",
						i
					);
				}

				// Each entry's No is compared with every other entry object, so the earlier entry
				// of a duplicate pair is reported first: with Nos 1, 2, 1 the error points at row
				// 0.
				if (zoneNames.Any(item => zoneName.No == item.No && !object.ReferenceEquals(zoneName, item))) {
					this.GridView.Type = zoneType;
					throw new InadequateInputGridException(
						this.GetMessage(MessageID.MESSAGE_DEC_ERR_DUPLICATE_NO),
						this.Grid,
						"No",
						i
					);
				}
			}
		}
	}
}
