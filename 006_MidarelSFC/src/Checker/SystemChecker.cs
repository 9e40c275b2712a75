/*
 * Validates the system-name settings for whichever settings-file type is active, running a fixed
 * set of field checks for the first series predicate that matches and then stopping. Each check
 * reads Settings.SystemSetting, and the indoor-count check also reads the zone settings. The first
 * problem found is reported by throwing InadequateInputGridException with the message, the grid
 * and the column index at row 0, so no later check runs. Every series branch checks the building
 * name first, so a missing name is reported ahead of anything else.
 */
using system = System;
using text = System.Text;
using VALRIVIA.Framework.Collections;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
using Midarel.Entity;
using ug = Infragistics.Win.UltraWinGrid;
using ui = Midarel.SFC.UI;
using Midarel.SFC.UI.Forms.Control;
using MessageID = Midarel.SFC.MessageID;

namespace Midarel.SFC.Checker {
	/// <summary>
	/// システム名称設定入力チェッククラス
	/// </summary>
	public class SystemChecker : AbstractChecker {

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="gridView">グリッドビュー</param>
		/// <param name="settings">設定</param>
		public SystemChecker(AbstractGridView gridView, Settings settings)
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
				// 建物名
				this.CheckBuildingName();
				// ビル管会社情報
				this.CheckContacts();
				// グラフ設定
				this.CheckGraphSetting();
				// 感知器個数
				this.CheckIndoorCount();
				// Returning here stops a setting that also matches a later predicate from being
				// checked a second time under another series.
				return;
			}
			//----------------------------------
			// [準拠シリーズ]
			//----------------------------------
			if (Settings.IsCompliantSeries()) {
				// 建物名
				this.CheckBuildingName();
				// ビル管会社情報
				this.CheckContacts();
				// 感知器個数
				this.CheckIndoorCount();
				return;
			}
			//----------------------------------
			// [BACnet]
			//----------------------------------
			if (Settings.IsBACnet()) {
				// 建物名
				this.CheckBuildingName();
				// 感知器個数
				this.CheckIndoorCount();
				// デバイスオブジェクト名設定
				this.CheckDeviceObjectNameSetting();
				return;
			}
			//----------------------------------
			// [単体リモコン]
			//----------------------------------
			if (Settings.IsChillerRemote()) {
				// 建物名
				this.CheckBuildingName();
				// 自身の号機番号No.
				this.CheckLocalID();
				return;
			}
			//----------------------------------
			// [ビル用マルチリモコン]
			//----------------------------------
			if (Settings.IsMultiRemote()) {
				// 建物名
				this.CheckBuildingName();
				// 自身の号機番号No.
				this.CheckLocalID();
				// 感知器個数
				this.CheckIndoorCount();
				return;
			}
			//----------------------------------
			// [SDCI]
			//----------------------------------
			if (Settings.IsSDCI()) {
				// 建物名
				this.CheckBuildingName();
				// 感知器個数
				this.CheckIndoorCount();
			}
		}

		/// <summary>
		/// 建物名のチェック
		/// </summary>
		private void CheckBuildingName() {
			// Null and empty are both treated as missing, and the error points at the BuildingName
			// column in row 0.
			if (string.IsNullOrEmpty(Settings.SystemSetting.BuildingName)) {
				ug::UltraGridColumn column = Grid.GetColumn("BuildingName");
				throw new InadequateInputGridException(
					this.GetMessage(MessageID.MESSAGE_DEC_ERR_REQUIERED, new object[] { 0, column.Header.Caption }),
					Grid, column.Index, 0);
			}
			// This runs only after the name passed the emptiness test, and what counts as excluded
			// depends on both the shared exclusion string and the current SystemType.
			if (StringUtility.HasExclusionCharacter(
				SystemDefault.ExclusionString,
				Settings.SystemSetting.BuildingName,
				Settings.SystemType
			)) {
				ug::UltraGridColumn column = Grid.GetColumn("BuildingName");
				throw new InadequateInputGridException(
					this.GetMessage(MessageID.MESSAGE_DEC_ERR_INVALID_CHAR, new object[] { column.Header.Caption }),
					Grid, column.Index, 0);
			}
		}

		/// <summary>
		/// ビル管会社情報のチェック
		/// </summary>
		private void CheckContacts() {
			// Iterate supplies each contact with its zero-based index, and the first contact
			// holding an excluded character throws; index 0 maps to column "Contact1" and to
			// number 1 in the message, index 2 to "Contact3".
			Settings.SystemSetting.Contacts.Iterate((item, index) => {
				if (StringUtility.HasExclusionCharacter(
					SystemDefault.ExclusionString,
					item,
					Settings.SystemType
				)) {
					throw new InadequateInputGridException(
						this.GetMessage(MessageID.MESSAGE_DEC_ERR_INVALID_CONTACTS_CHAR, new object[] {index + 1}),
						Grid,
						Grid.GetColumn(string.Format("Contact{0}", index + 1)).Index, 0);
				}
			});
		}

		/// <summary>
		/// 自身の号機番号No.のチェック
		/// </summary>
		private void CheckLocalID() {
			// Only the underscore is rejected here; any other content passes this check.
			if (Settings.SystemSetting.LocalID.Contains("_")) {
				ug::UltraGridColumn column = Grid.GetColumn("LocalID");
				throw new InadequateInputGridException(
					this.GetMessage(MessageID.MESSAGE_DEC_ERR_NOT_SUPPORT_CHARACTER, new object[] { column.Header.Caption }),
					Grid, column.Index, 0);
			}
		}

		/// <summary>
		/// グラフ設定のチェック
		/// </summary>
		private void CheckGraphSetting() {
			// When graph setting is not allowed by SystemDefault, the temperature range is not
			// validated at all.
			if (!SystemDefault.AllowSettingGraph) {
				return;
			}
			// Equal values fail too, so the maximum must be strictly greater: minimum 20 with
			// maximum 20 throws, while minimum 20 with maximum 21 passes, and the error is placed
			// on the minimum column.
			if (Settings.SystemSetting.TemperatureGraphDisplayMaximum <= Settings.SystemSetting.TemperatureGraphDisplayMinimum) {
				ug::UltraGridColumn columnMin = Grid.GetColumn("TemperatureGraphDisplayMinimum");
				ug::UltraGridColumn columnMax = Grid.GetColumn("TemperatureGraphDisplayMaximum");
				// 温度表示上限が温度表示下限以下でないこと
				throw new InadequateInputGridException(
						this.GetMessage(MessageID.MESSAGE_DEC_ERR_OVERLAPPING, new object[] { columnMin.Header.Caption, columnMax.Header.Caption }),
						Grid,
						columnMin.Index, 0);
			}
		}

		/// <summary>
		/// 感知器個数のチェック
		/// </summary>
		private void CheckIndoorCount() {
			// マルチ用BNIFは無視
			if (Settings.IsBNIF()) {
				// BNIF settings skip the count comparison entirely.
				return;
			}
			// 感知器個数非表示設定
			if (SystemDefault.HideNumberOfIndoor) {
				return;
			}
			// The configured count is compared with the number of indoor entries actually listed
			// in the zone settings.
			int indoor = Settings.ZoneSetting.GetIndoorList().Count;
			// For example, a count of 5 with 7 listed selects the less-than error, a count of 8
			// with 5 listed selects the beware message, and equal values leave this null.
			MessageID? messageid = null;
			if (Settings.SystemSetting.IndoorUnitCount < indoor) {
				// 感知器個数が感知器情報の数より少ないためエラーを出す
				messageid = MessageID.MESSAGE_DEC_ERR_INDOOR_INFO_LESS_THAN;
			} else if (Settings.SystemSetting.IndoorUnitCount > indoor) {
				// 感知器個数が感知器情報の数より多いため確認のエラーを出す
				messageid = MessageID.MESSAGE_DEC_BEWARE_INDOOR_INFO_LESS_THAN;
			}
			// The beware message is thrown the same way as the error, so an over-count also stops
			// validation.
			if (messageid != null) {
				throw new InadequateInputGridException(
						this.GetMessage(messageid.Value),
						Grid,
						Grid.GetColumn("IndoorUnitCount").Index, 0);
			}
		}
		/// <summary>
		/// デバイスオブジェクト名設定のチェック
		/// </summary>
		private void CheckDeviceObjectNameSetting() {
			// When device object naming is not allowed by SystemDefault, nothing below is checked.
			if (!SystemDefault.AllowDeviceObjectNameSetting) {
				return;
			}
			if (string.IsNullOrEmpty(Settings.SystemSetting.DeviceObjectNameSetting)) {
				ug::UltraGridColumn column = Grid.GetColumn("DeviceObjectNameSetting");
				throw new InadequateInputGridException(
					this.GetMessage(MessageID.MESSAGE_DEC_ERR_REQUIERED, new object[] { 0, column.Header.Caption }),
					Grid, column.Index, 0);
			}
			// Unlike the building name, this value goes through a dedicated character validator
			// rather than the exclusion string and SystemType.
			if (!StringUtility.ValidateDeviceObjectNameSettingCharacter(Settings.SystemSetting.DeviceObjectNameSetting)) {
				ug::UltraGridColumn column = Grid.GetColumn("DeviceObjectNameSetting");
				throw new InadequateInputGridException(
					this.GetMessage(MessageID.MESSAGE_DEC_ERR_INVALID_CHAR, new object[] { column.Header.Caption }),
					Grid, column.Index, 0);
			}
		}
	}
}
