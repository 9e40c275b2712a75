/*
 * Shows pulse input channels in an editable grid and keeps the saved settings consistent with each
 * edit. Initialize has to run before SetValue, because it sets the Settings and SystemDefault
 * values that the other methods read. SetValue builds one PulseViewModel per channel and binds
 * them as an array. Every method then finds a row's model by using the grid row index as a
 * position in that array, so the array order and the row order must match. Cell-update handlers
 * check and confirm changes, release channels that other equipment settings already use, re-apply
 * column enabling and raise IOFunctionChanged and OnEdited.
 */
using System;
using System.Linq;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;

namespace Midarel.SFC.UI.Forms.Control
{
	/// <summary>パルス設定画面GridView</summary>
	public class PulseGridView : AbstractGridView
	{
		#region 定数

		/// <summary>Seemas II用IO機能KEY</summary>
		private const string Key_Seemas2IOFunction = "SeemasII_IOFunction";

		#endregion

		#region フィールド

		/// <summary>コンポーネント</summary>
		private System.ComponentModel.IContainer components;

		/// <summary>パルス設定Grid</summary>
		private BasicGrid InterfaceSettingPulseGrid;

		/// <summary>パルス情報BindingSource</summary>
		private System.Windows.Forms.BindingSource PulseViewModelBindingSource;

		#endregion

		#region プロパティ

		/// <summary>表示DataGrid</summary>
		public override BasicGrid Grid => this.InterfaceSettingPulseGrid;

		/// <summary>Pulse情報</summary>
		private PulseViewModel[] SourceItems => this.Grid.DataSource as PulseViewModel[] ?? new PulseViewModel[0];

		#endregion

		#region コンストラクタ

		/// <summary>コンストラクタ</summary>
		public PulseGridView()
		{
			this.InitializeComponent();
			// Event handlers are attached only when the designer created the grid.
			if (this.Grid == null) return;

			this.Grid.InitializeRow += this.Grid_InitializeRow;
			this.Grid.BeforeCellUpdate += this.Grid_BeforeCellUpdate;
			this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
			this.Grid.BeforeExitEditMode += this.Grid_BeforeExitEditMode;
			this.Grid.AfterExitEditMode += this.Grid_AfterExitEditMode;
			// Leaving the grid ends edit mode, so a pending edit goes through the update handlers
			// instead of staying open.
			this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
		}

		#endregion

		#region イベント(EventHandler)

		/// <summary>IO機能変更時イベント</summary>
		public event EventHandler IOFunctionChanged;

		/// <summary>IO機能変更時イベント</summary>
		private void OnIOFunctionChanged()
		{
			this.IOFunctionChanged?.Invoke(this, new EventArgs());
		}

		#endregion

		#region イベント(UltraGrid)

		/// <summary>行初期化</summary>
		private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
		{
			try
			{
				this.Grid.BeginUpdate();
				// A re-initialised row returns early, but the finally block still calls EndUpdate
				// to match BeginUpdate.
				if (e.ReInitialize) return;
				this.SetColumnEnabled(e.Row);
			}
			catch (Exception ex)
			{
				this.ShowException(ex);
			}
			finally
			{
				this.Grid.EndUpdate();
			}
		}

		/// <summary>セル更新前イベント</summary>
		private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
		{
			try {
				var key = e.Cell.Column.Key;
				if (key.IsKeyword(nameof(PulseViewModel.IOFunction))) { 
					// An empty cell is read as None, and None needs no confirmation and releases
					// nothing.
					var fn = e.Cell.GetValue(IOFunctions.None);
					if (fn == IOFunctions.None) return;

					var current = this.SourceItems[e.Cell.Row.Index];
					// The matching detail has the same interface number as the row's Index and the
					// same channel number as its ChannelIndex. It can be null when nothing
					// matches.
					var detail = this.Settings.TargetInterfaces(fn, false).FirstOrDefault(d => d.InterfaceNo == current.Index && d.ChannelNo == current.ChannelIndex);

					// The user is asked only when the function is already used. Any answer other
					// than OK cancels the edit.
					if (this.Settings.HasUsedIOFunction(fn, detail) && this.ShowConfirmMessage(MessageID.SFC0_0201, System.Windows.Forms.MessageBoxIcon.Question) != System.Windows.Forms.DialogResult.OK)
					{
						e.Cancel = true;
						return;
					}

					// References are released before the new function is stored.
					this.RemoveUsedIoFnuctions(detail);
				}
				else if (key.IsKeyword(nameof(PulseViewModel.DisplayName)))
				{
					var newName = Convert.ToString(e.NewValue);
					// An empty name is accepted without checks, but a whitespace-only name is
					// rejected. For example, "" passes and "  " is refused.
					if (string.IsNullOrEmpty(newName)) return;
					if (string.IsNullOrWhiteSpace(newName))
					{
						this.ShowMessage(MessageID.SFC0_0238, System.Windows.Forms.MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
						e.Cancel = true;
						return;
					}

					var curItem = this.SourceItems[e.Cell.Row.Index];
					// The new name is compared with every other data row's name through IsKeyword.
					// A match cancels the edit.
					if (this.Grid.GetDataRows(true).Select(r => new { Row = r, Data = this.SourceItems[r.Index] }).Any(x => x.Row != e.Cell.Row && x.Data.DisplayName.IsKeyword(newName)))
					{
						this.ShowMessage(MessageID.SFC0_0905, System.Windows.Forms.MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
						e.Cancel = true;
					}
				}
			}
			catch (Exception ex) {
				this.ShowException(ex);
			}
		}

		/// <summary>セル更新後イベント</summary>
		private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
		{
			try
			{
				// BeginUpdate is paired with EndUpdate in the finally block.
				this.Grid.BeginUpdate();

				var key = e.Cell.Column.Key;
				if (key.IsKeyword(nameof(PulseViewModel.IOFunction)))
				{
					// Changing the function can enable or disable the constant and name cells, so
					// this runs before listeners are notified.
					this.SetColumnEnabled(e.Cell.Row);
					this.OnIOFunctionChanged();
				}
			}
			catch (Exception ex)
			{
				this.ShowException(ex);
			}
			finally
			{
				this.Grid.EndUpdate();
				// OnEdited is raised after every cell update, even when an exception was shown.
				this.OnEdited(new EventArgs());
			}
		}

		/// <summary>セル編集モード終了後のイベント</summary>
		private void Grid_AfterExitEditMode(object sender, EventArgs e)
		{
			try
			{
				var cell = this.Grid.ActiveCell;
				// Only cells with the plain Edit style go on to CorrectTextLength; drop-down and
				// other styles are skipped.
				if (cell == null || (cell.StyleResolved != ColumnStyle.Edit)) return;
				this.Grid.CorrectTextLength();
			}
			catch (Exception ex)
			{
				this.ShowException(ex);
			}
		}

		#endregion

		#region パブリック メソッド

		/// <summary>画面を初期化します</summary>
		/// <param name="message">メッセージ管理コントロール</param>
		/// <param name="parameter">パラメータファイル情報</param>
		/// <param name="settings">セーブデータ情報</param>
		/// <inheritdoc/>
		public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
		{
			// The base call goes first so that Settings and SystemDefault are set before the steps
			// below read them.
			base.Initialize(message, parameter, settings);
			this.InitializeDropDownList();
			this.InitializeHiddenColumns();
			this.InitializeInputLimitValue();
		}

		/// <summary>コントロールに値をセットする</summary>
		public override void SetValue()
		{
			this.TryBeginUpdate(delegate {
				var builtName = this.GetMessage(MessageID.SFC0_0262);
				// Built-in controller channels come first, and only on a 128 touch screen; server
				// pulse interfaces follow. Each channel becomes one row. For example, two server
				// interfaces with four channels each give eight rows, indexed (0,0) through (1,3).
				var items = new[] {
					this.Settings.Is128TouchScreen() ?
					this.Settings.ControllerBuildInSetting.IOInterfacePulse.SelectMany(
						(RelayInterface item, int ri) => item.Channels.Select((_, ci) => new PulseViewModel(item, ri, ci, builtName))) :
					Enumerable.Empty<PulseViewModel>(),
					this.Settings.ServerPulseInterface().SelectMany((item, ri) =>
						item.Channels.Select((_, ci) => new PulseViewModel(item, ri, ci)))
				}
				.SelectMany(list => list);

				// The data is bound as an array because SourceItems casts DataSource to
				// PulseViewModel[]; any other type would make SourceItems empty.
				this.Grid.DataSource = items.ToArray();
				this.SetHiddenRelays();
			});
		}

		/// <summary>[隠し]リレー装置を設定する</summary>
		public void SetHiddenRelays()
		{
			this.TryBeginUpdate(delegate {
				this.Grid.GetDataRows(false)
					.Select(r => new { Row = r, Data = this.SourceItems[r.Index] })
					.Iterate(x => {
						// A standard row is hidden when its interface Index is at or beyond the
						// server's PulseCount. For example, with PulseCount 2, interfaces 0 and 1
						// stay visible and interface 2 is hidden.
						x.Row.Hidden = (x.Data.IsStandard && x.Data.Index >= this.Settings.TargetServer().PulseCount);
						if (!x.Row.Hidden) return;

						// A hidden channel has its references released and its function, constant
						// and name reset, so it keeps no settings.
						if (x.Data.IOFunction != IOFunctions.None)
						{
							var detail = this.Settings.TargetInterfaces(x.Data.IOFunction, true).FirstOrDefault(d => d.InterfaceNo == x.Data.Index && d.ChannelNo == x.Data.ChannelIndex);
							this.RemoveUsedIoFnuctions(detail);
						}

						x.Data.IOFunction = IOFunctions.None;
						x.Data.PulseConstants = 0;
						x.Data.DisplayName = string.Empty;
						this.SetColumnEnabled(x.Row);
					});
			});
		}

		/// <summary>[内蔵IO]リレー装置を設定する</summary>
		public void SetEnableBuiltInIO()
		{
			this.TryBeginUpdate(delegate
			{
				if (!this.Settings.Is128TouchScreen()) return;

				var builtIn = this.Settings.ControllerBuildInSetting;
				var sources = this.SourceItems;
				const int interfaceIndex = 0;
				// Collects the channel positions of built-in IO interface 0 that have an IO
				// function; the count comes from the pulse interface's channel array.
				var usedIndexs = Enumerable.Range(0, builtIn.IOInterfacePulse[interfaceIndex].Channels.Length)
					.Where(i => builtIn.IOInterface[interfaceIndex].Channels[i].IOFunction != IOFunctions.None).ToArray();

				this.Grid.GetDataRows(false)
					.Where(r => sources[r.Index].IsBuiltIn)
					.Iterate(r => { r.SetEnabled(!usedIndexs.Any(u => u == sources[r.Index].ChannelIndex)); });
			});
		}

		/// <summary>指定のチャンネルと同じか判定する</summary>
		/// <param name="row">指定行</param>
		/// <param name="item">チャンネル</param>
		/// <returns>true..同じ</returns>
		public bool IsSameChannel(UltraGridRow row, Channel item)
		{
			// The row index is used directly as the position in SourceItems.
			return this.SourceItems[row.Index].IsSameChannel(item);
		}

		/// <summary>チャンネル名を更新する</summary>
		public void UpdateChannelName()
		{
			this.SourceItems.Iterate(m => m.UpdateChannelName());
		}

		#endregion

		#region プライベート メソッド

		/// <summary>ドロップダウンリストの初期設定を行う。</summary>
		private void InitializeDropDownList()
		{
			this.Grid.SetAllValueListHeight();
			this.Grid.SetValueListType<IOFunctions>(nameof(PulseViewModel.IOFunction));
			// The hidden SEEMAS II column gets the same IOFunctions list type, so the lists can be
			// swapped below.
			this.Grid.SetValueListType<IOFunctions>(Key_Seemas2IOFunction);

			if (this.Settings.IsSeemasII())
			{
				// SEEMAS II はIO機能のドロップダウン表示を独自に切り替える。
				var kana = this.Grid.GetColumn(Key_Seemas2IOFunction).ValueList;
				// The two columns exchange value lists.
				this.Grid.GetColumn(Key_Seemas2IOFunction).ValueList = this.Grid.GetColumn(nameof(PulseViewModel.IOFunction)).ValueList;
				this.Grid.GetColumn(nameof(PulseViewModel.IOFunction)).ValueList = kana;
				// Before the list opens, the cell text is made transparent, the cell is given the
				// hidden column's list and edit mode is entered.
				this.Grid.BeforeCellListDropDown += delegate (object s, CancelableCellEventArgs e) {
					e.Cell.Appearance.ForeColor = System.Drawing.Color.Transparent;
					e.Cell.ValueList = this.Grid.GetColumn(Key_Seemas2IOFunction).ValueList;
					this.Grid.PerformAction(UltraGridAction.EnterEditMode);
				};
				// On close-up, the row's text colour is restored and the cell-level list is
				// cleared, so the column list applies again.
				this.Grid.AfterCellListCloseUp += delegate (object s, CellEventArgs e) {
					e.Cell.Appearance.ForeColor = e.Cell.Row.Appearance.ForeColor;
					e.Cell.ValueList = null;
				};
			}
		}

		/// <summary>非表示カラムの初期設定を行う。</summary>
		private void InitializeHiddenColumns()
		{
			this.TryBeginUpdate(delegate {
				// The display-name column shows only when grouping of pulse channels is allowed.
				this.Grid.GetColumn(nameof(PulseViewModel.DisplayName)).Hidden = !this.SystemDefault.AllowGroupingPulseChannel;
			});
		}

		/// <summary>入力値制限を設定する</summary>
		private void InitializeInputLimitValue()
		{
			// The allowed range widens from the designer's 0.1–99.9 to 0.001–100.
			if (this.SystemDefault.AllowExtensionPulseRange)
			{
				// パルス定数範囲拡張
				this.Grid.GetColumn(nameof(PulseViewModel.PulseConstants)).SetInputRange(0.001, 100);
			}
		}

		/// <summary>カラム入力可否設定をする</summary>
		/// <param name="row">対象行</param>
		private void SetColumnEnabled(UltraGridRow row)
		{
			// Only PowerMeter rows can edit the pulse constant and display name; every other
			// function locks both cells.
			var isPulse = this.SourceItems[row.Index].IOFunction == IOFunctions.PowerMeter;
			if (isPulse)
			{
				row.Cells[nameof(PulseViewModel.PulseConstants)].SetEnabled(true);
				row.Cells[nameof(PulseViewModel.DisplayName)].SetEnabled(true);

			}
			else
			{
				row.Cells[nameof(PulseViewModel.PulseConstants)].SetEnabled(false);
				row.Cells[nameof(PulseViewModel.DisplayName)].SetEnabled(false);
			}
		}

		/// <summary>IO機能として使用されているチャンネルを解除する</summary>
		/// <param name="detail">装置詳細クラス</param>
		private void RemoveUsedIoFnuctions(InterfaceDetail detail)
		{
			// Clears the channel from outdoor, indoor and digital IO equipment settings alike.
			this.Settings.OutdoorSettings.Iterate(s => s.ClearChannel(detail));
			this.Settings.GetIndoors().Iterate(s => s.ClearChannel(detail));
			this.Settings.DigitalIOEquipmentSettings.Iterate(s => s.ClearChannel(detail));
		}

		#endregion

		#region Dispose

		/// <summary> Resources 破棄</summary>
		/// <param name="disposing">true..Managedを破棄 / false..Unmanagedのみ破棄</param>
		protected override void Dispose(bool disposing)
		{
			// The container is disposed only on an explicit dispose and only if it was created.
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}

			base.Dispose(disposing);
		}

		#endregion

		#region コンポーネント デザイナーで生成されたコード

		/// <summary>デザイナー サポートに必要なメソッドです。</summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("PulseViewModel", -1);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitNo", -1, null, 31453983, 0, 0);
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", -1, null, 31453983, 1, 0);
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelNo", -1, null, 31453983, 2, 0);
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IOFunction", -1, null, 31453984, 0, 0);
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseConstants", -1, null, 31453984, 1, 0);
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName", -1, null, 31453984, 2, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Index");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelIndex");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Category");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsStandard");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBuiltIn");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_Seemas2IOFunction, 0);
			Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Header", 31453983);
			Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Data", 31453984);
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			this.InterfaceSettingPulseGrid = new BasicGrid();
			this.PulseViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
			((System.ComponentModel.ISupportInitialize)(this.InterfaceSettingPulseGrid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.PulseViewModelBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// InterfaceSettingPulseGrid
			// 
			this.InterfaceSettingPulseGrid.DataSource = this.PulseViewModelBindingSource;
			appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
			this.InterfaceSettingPulseGrid.DisplayLayout.Appearance = appearance1;
			ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance2.BackColor = System.Drawing.SystemColors.Control;
			appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
			appearance2.TextHAlignAsString = "Center";
			appearance2.TextVAlignAsString = "Middle";
			ultraGridColumn1.CellAppearance = appearance2;
			ultraGridColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn1.Header.Editor = null;
			ultraGridColumn1.Header.Fixed = true;
			ultraGridColumn1.MaxWidth = 148;
			ultraGridColumn1.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
			ultraGridColumn1.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
			ultraGridColumn1.MinWidth = 148;
			ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance3.BackColor = System.Drawing.SystemColors.Control;
			appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
			appearance3.TextHAlignAsString = "Center";
			appearance3.TextVAlignAsString = "Middle";
			ultraGridColumn2.CellAppearance = appearance3;
			ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn2.Header.Editor = null;
			ultraGridColumn2.Header.Fixed = true;
			ultraGridColumn2.MaxWidth = 120;
			ultraGridColumn2.MinWidth = 120;
			ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance4.BackColor = System.Drawing.SystemColors.Control;
			appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
			appearance4.TextHAlignAsString = "Center";
			appearance4.TextVAlignAsString = "Middle";
			ultraGridColumn3.CellAppearance = appearance4;
			ultraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn3.Header.Editor = null;
			ultraGridColumn3.Header.Fixed = true;
			ultraGridColumn3.MaxWidth = 90;
			ultraGridColumn3.MinWidth = 90;
			appearance5.TextHAlignAsString = "Left";
			ultraGridColumn4.CellAppearance = appearance5;
			ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
			ultraGridColumn4.MinWidth = 50;
			ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn4.Width = 150;
			appearance6.TextHAlignAsString = "Right";
			ultraGridColumn5.CellAppearance = appearance6;
			ultraGridColumn5.MaskInput = "{double:2.1}";
			ultraGridColumn5.MaxValue = 99.9D;
			ultraGridColumn5.MinValue = 0.1D;
			ultraGridColumn5.MinWidth = 120;
			ultraGridColumn5.PromptChar = ' ';
			ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleNonNegative;
			ultraGridColumn5.Width = 240;
			ultraGridColumn6.MaxLength = 100;
			ultraGridColumn6.MinWidth = 120;
			ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
			ultraGridColumn6.Width = 240;
			ultraGridColumn7.Header.Editor = null;
			ultraGridColumn7.Header.VisiblePosition = 6;
			ultraGridColumn7.Hidden = true;
			ultraGridColumn8.Header.Editor = null;
			ultraGridColumn8.Header.VisiblePosition = 7;
			ultraGridColumn8.Hidden = true;
			ultraGridColumn9.Header.Editor = null;
			ultraGridColumn9.Header.VisiblePosition = 8;
			ultraGridColumn9.Hidden = true;
			ultraGridColumn10.Header.Editor = null;
			ultraGridColumn10.Header.VisiblePosition = 9;
			ultraGridColumn10.Hidden = true;
			ultraGridColumn11.Header.Editor = null;
			ultraGridColumn11.Header.VisiblePosition = 10;
			ultraGridColumn11.Hidden = true;
			ultraGridColumn12.Header.Editor = null;
			ultraGridColumn12.Header.VisiblePosition = 11;
			ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridBand1.Columns.AddRange(new object[] {
				ultraGridColumn1,
				ultraGridColumn2,
				ultraGridColumn3,
				ultraGridColumn4,
				ultraGridColumn5,
				ultraGridColumn6,
				ultraGridColumn7,
				ultraGridColumn8,
				ultraGridColumn9,
				ultraGridColumn10,
				ultraGridColumn11,
				ultraGridColumn12});
			ultraGridGroup1.Header.Editor = null;
			ultraGridGroup1.Header.Fixed = true;
			ultraGridGroup1.Key = "Group_Header";
			ultraGridGroup2.Key = "Group_Data";
			ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
				ultraGridGroup1,
				ultraGridGroup2});
			ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
			ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
			ultraGridBand1.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.InterfaceSettingPulseGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			this.InterfaceSettingPulseGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			this.InterfaceSettingPulseGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
			this.InterfaceSettingPulseGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
			this.InterfaceSettingPulseGrid.DisplayLayout.MaxColScrollRegions = 1;
			this.InterfaceSettingPulseGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance7.AlphaLevel = ((short)(240));
			appearance7.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.ActiveCellAppearance = appearance7;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.CellAppearance = appearance8;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.MaxSelectedCells = 1;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.MaxSelectedRows = 0;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.MinRowHeight = 22;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
			this.InterfaceSettingPulseGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
			this.InterfaceSettingPulseGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
			this.InterfaceSettingPulseGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.InterfaceSettingPulseGrid.DisplayLayout.UseFixedHeaders = true;
			this.InterfaceSettingPulseGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			this.InterfaceSettingPulseGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.InterfaceSettingPulseGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.InterfaceSettingPulseGrid.Location = new System.Drawing.Point(0, 0);
			this.InterfaceSettingPulseGrid.Name = "InterfaceSettingPulseGrid";
			this.InterfaceSettingPulseGrid.SheetKey = null;
			this.InterfaceSettingPulseGrid.Size = new System.Drawing.Size(650, 245);
			this.InterfaceSettingPulseGrid.TabIndex = 0;
			this.InterfaceSettingPulseGrid.Text = "pulse";
			this.InterfaceSettingPulseGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
			this.InterfaceSettingPulseGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			// 
			// PulseViewModelBindingSource
			// 
			this.PulseViewModelBindingSource.DataSource = typeof(PulseViewModel);
			// 
			// PulseGridView
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.InterfaceSettingPulseGrid);
			this.Name = "PulseGridView";
			this.Size = new System.Drawing.Size(650, 245);
			((System.ComponentModel.ISupportInitialize)(this.InterfaceSettingPulseGrid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.PulseViewModelBindingSource)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
