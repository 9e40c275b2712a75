/*
 * Shows a server's digital I/O relay channels in an editable grid, one row per channel, where each
 * channel's I/O function and signal logic are chosen. SetValue flattens every relay interface's
 * channels into an array of view models and makes it the grid's data source. Every handler maps a
 * grid row back to its model through SourceItems by row index, so row order must match that array.
 * Picking a function clears it from the interfaces that already hold it, after confirmation, and
 * then recomputes whether non-input rows stay editable.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using static Midarel.IOFunctions;

namespace Midarel.SFC.UI.Forms.Control
{
	public class DemandControlInterfaceDioGridView : AbstractGridView
	{
		private const string Key_Seemas2IOFunction = "SeemasII_IOFunction";
		private IContainer components;

		private BasicGrid DemandControlInterfaceDioGrid;

		private global::System.Windows.Forms.BindingSource DigitalIOViewModelBindingSource;

		public override BasicGrid Grid => DemandControlInterfaceDioGrid;

		/// <summary>
		/// Falls back to an empty array while the data source is still the designer's binding
		/// source, so indexing it before SetValue throws rather than yielding null.
		/// </summary>
		private DigitalIOViewModel[] SourceItems => ((UltraGridBase)Grid).DataSource as DigitalIOViewModel[] ?? new DigitalIOViewModel[0];

		public DemandControlInterfaceDioGridView()
		{
			InitializeComponent();
			if (Grid == null)
			{
				return;
			}
			Grid.InitializeRow += Grid_InitializeRow;
			Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
			Grid.AfterCellUpdate += Grid_AfterCellUpdate;
			((global::System.Windows.Forms.Control)Grid).LostFocus += delegate
			{
				// Ends any open cell edit when focus leaves the grid, so an edit is not left
				// pending.
				Grid.PerformAction(UltraGridAction.ExitEditMode);
			};
		}

		private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
		{
			try
			{
				Grid.BeginUpdate();
				// Per-row settings are applied only on a row's first initialization, and
				// AfterCellUpdate recomputes enablement on later edits.
				if (!e.ReInitialize)
				{
					InitializeRowCellsSetting(e.Row);
					SetColumnEnabled(e.Row);
				}
			}
			catch (Exception exception)
			{
				ShowException(exception);
			}
			finally
			{
				Grid.EndUpdate();
			}
		}

		private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
		{
			try
			{
				string key = ((KeyedSubObjectBase)e.Cell.Column).Key;
				DigitalIOViewModel digitalIOViewModel = SourceItems[e.Cell.Row.Index];
				if (key.IsKeyword("IOFunction"))
				{
					IOFunctions iOFunctions = (IOFunctions)e.NewValue;
					// If the interfaces returned for the new function are not empty, Q201 asks
					// first and anything but OK cancels the edit. Otherwise the function is
					// cleared on each of them, which does nothing when there are none.
					if (iOFunctions == None)
					{
						return;
					}
					if (base.Settings.TargetInterfaces(iOFunctions, false).Any() && ShowConfirmMessage(MessageID.Q201, global::System.Windows.Forms.MessageBoxIcon.Question) != global::System.Windows.Forms.DialogResult.OK)
					{
						e.Cancel = true;
					}
					else
					{
						base.Settings.TargetInterfaces(iOFunctions, false).Iterate(delegate(global::Midarel.SFC.Entity.InterfaceDetail d)
						{
							d.Channel.IOFunction = None;
						});
					}
				}
			}
			catch (Exception exception)
			{
				ShowException(exception);
			}
		}

		private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
		{
			try
			{
				Grid.BeginUpdate();
				string key = ((KeyedSubObjectBase)e.Cell.Column).Key;
				// Only non-input rows are rechecked; choosing Demand there disables the whole row.
				if (!SourceItems[e.Cell.Row.Index].IsInput && key.IsKeyword("IOFunction"))
				{
					SetColumnEnabled(e.Cell.Row);
				}
			}
			catch (Exception exception)
			{
				ShowException(exception);
			}
			finally
			{
				Grid.EndUpdate();
				// OnEdited is in the finally block, so it fires even when the handler threw.
				OnEdited(new EventArgs());
			}
		}

		public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Midarel.SFC.Entity.Parameter parameter, global::Midarel.Entity.Settings settings)
		{
			base.Initialize(message, parameter, settings);
			InitializeDropDownList();
		}

		public override void SetValue()
		{
			TryBeginUpdate(delegate
			{
				// For example, two relays with four channels each give eight rows, each built from
				// its relay index and channel index.
				Grid.DataSource = (from d in Settings.TargetServer().DigitalIOInterface.SelectMany((RelayInterface item, int ri) => item.Channels.Select((Channel _, int ci) => new DigitalIOViewModel(item, ri, ci)))
					select d).ToArray();
				// Runs after the data source is set because it indexes rows into SourceItems.
				SetHiddenRelays();
			});
		}

		private void InitializeDropDownList()
		{
			Grid.SetAllValueListHeight();
			Grid.SetValueListType<DigitalIOViewModel.ChannelType>("Type");
			Grid.SetValueListType<IOFunctions>("IOFunction");
			Grid.SetValueListType<IOFunctions>("SeemasII_IOFunction");
			Grid.SetValueListType<SignalLogics>("SignalLogic");
			Grid.SetValueListType<SignalLogics>("GeneralSignal");
			Grid.BeforeCellListDropDown += delegate(object s, CancelableCellEventArgs e)
			{
				// For non-input rows only, the cell borrows the hidden SeemasII_IOFunction list
				// for this drop-down. The close-up handler then resets the cell to the column's
				// own list.
				if (!SourceItems[e.Cell.Row.Index].IsInput)
				{
					e.Cell.ValueList = Grid.GetColumn("SeemasII_IOFunction").ValueList;
					Grid.PerformAction(UltraGridAction.ShowDropDown);
				}
			};
			Grid.AfterCellListCloseUp += delegate(object s, CellEventArgs e)
			{
				e.Cell.ValueList = null;
			};
		}

		private void InitializeRowCellsSetting(UltraGridRow row)
		{
			DigitalIOViewModel digitalIOViewModel = SourceItems[row.Index];
			if (digitalIOViewModel.IsOutput)
			{
				UltraGridCell ultraGridCell = row.Cells["SignalLogic"];
				ultraGridCell.SetEnabled(false);
				((AppearanceBase)ultraGridCell.Appearance).TextHAlign = HAlign.Center;
				// A cloned list gives the row its own items, so rewriting their display text
				// leaves the column's list untouched.
				ultraGridCell.ValueList = (Grid.GetColumn("SignalLogic").ValueList as ValueList)?.Clone() as ValueList;
				SetOutputChannelTextCell(row, digitalIOViewModel);
			}
		}

		private void SetHiddenRelays()
		{
			TryBeginUpdate(delegate
			{
				(from r in Grid.GetDataRows(false)
					select new { Row = r, Data = SourceItems[r.Index] }).Iterate(x =>
				{
					// Standard relays beyond the server's count are hidden; with DigitalIOCount 2,
					// standard rows with Index 2 or more are hidden. Under BACnet, output rows are
					// also hidden.
					x.Row.Hidden = x.Data.IsStandard && x.Data.Index >= Settings.TargetServer().DigitalIOCount;
					x.Row.Hidden = ((!Settings.IsBACnet()) ? x.Row.Hidden : (x.Row.Hidden || x.Data.IsOutput));
				});
			});
		}

		private void SetColumnEnabled(UltraGridRow row)
		{
			DigitalIOViewModel digitalIOViewModel = SourceItems[row.Index];
			// A row is editable only for an output channel whose function is not Demand (the demand input).
			row.SetEnabled(!digitalIOViewModel.IsInput && digitalIOViewModel.IOFunction != IOFunctions.Demand);
		}

		private void SetOutputChannelTextCell(UltraGridRow row, DigitalIOViewModel current)
		{
			// Every item in the output row's SignalLogic list shows the same text: the Q2175
			// message for Demand, "-" otherwise.
			string setText = ((current.IOFunction == IOFunctions.Demand) ? GetMessage(MessageID.Q2175) : "-");
			(row.Cells["SignalLogic"].ValueList as ValueList)?.ValueListItems.OfType<ValueListItem>().Iterate(delegate(ValueListItem v)
			{
				v.DisplayText = setText;
			});
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The columns after GeneralSignal are hidden and only carry view-model flags and the
		/// alternative function lists that the drop-down code reads.
		/// </summary>
		private void InitializeComponent()
		{
			components = new global::System.ComponentModel.Container();
			Appearance appearance1 = new Appearance();
			UltraGridBand ultraGridBand1 = new UltraGridBand("DigitalIOViewModel", -1);
			UltraGridColumn ultraGridColumn1 = new UltraGridColumn("UnitNo", -1, null, 6995553, 0, 0);
			Appearance appearance2 = new Appearance();
			UltraGridColumn ultraGridColumn2 = new UltraGridColumn("Name", -1, null, 6995553, 1, 0);
			Appearance appearance3 = new Appearance();
			UltraGridColumn ultraGridColumn3 = new UltraGridColumn("Type", -1, null, 6995553, 2, 0);
			Appearance appearance4 = new Appearance();
			UltraGridColumn ultraGridColumn4 = new UltraGridColumn("ChannelNo", -1, null, 6995553, 3, 0);
			Appearance appearance5 = new Appearance();
			UltraGridColumn ultraGridColumn5 = new UltraGridColumn("IOFunction", -1, null, 6995554, 0, 0);
			UltraGridColumn ultraGridColumn6 = new UltraGridColumn("SignalLogic", -1, null, 6995554, 1, 0);
			UltraGridColumn ultraGridColumn7 = new UltraGridColumn("GeneralSignal", -1, null, 6995554, 2, 0);
			UltraGridColumn ultraGridColumn8 = new UltraGridColumn("Index");
			UltraGridColumn ultraGridColumn9 = new UltraGridColumn("ChannelIndex");
			UltraGridColumn ultraGridColumn10 = new UltraGridColumn("Category");
			UltraGridColumn ultraGridColumn11 = new UltraGridColumn("IsStandard");
			UltraGridColumn ultraGridColumn12 = new UltraGridColumn("IsBuiltIn");
			UltraGridColumn ultraGridColumn13 = new UltraGridColumn("IsInput");
			UltraGridColumn ultraGridColumn14 = new UltraGridColumn("IsOutput");
			UltraGridColumn ultraGridColumn15 = new UltraGridColumn("128TSC_IOFunction", 0);
			UltraGridColumn ultraGridColumn16 = new UltraGridColumn("SeemasII_IOFunction", 1);
			UltraGridGroup ultraGridGroup1 = new UltraGridGroup("Group_Header", 6995553);
			UltraGridGroup ultraGridGroup2 = new UltraGridGroup("Group_Data", 6995554);
			Appearance appearance6 = new Appearance();
			Appearance appearance7 = new Appearance();
			DemandControlInterfaceDioGrid = new global::Midarel.SFC.UI.Forms.Control.BasicGrid();
			DigitalIOViewModelBindingSource = new global::System.Windows.Forms.BindingSource(components);
			((global::System.ComponentModel.ISupportInitialize)DemandControlInterfaceDioGrid).BeginInit();
			((global::System.ComponentModel.ISupportInitialize)DigitalIOViewModelBindingSource).BeginInit();
			SuspendLayout();
			DemandControlInterfaceDioGrid.DataSource = DigitalIOViewModelBindingSource;
			appearance1.BackColor = global::System.Drawing.SystemColors.AppWorkspace;
			DemandControlInterfaceDioGrid.DisplayLayout.Appearance = appearance1;
			ultraGridColumn1.CellActivation = Activation.Disabled;
			appearance2.BackColor = global::System.Drawing.SystemColors.Control;
			appearance2.ForeColorDisabled = global::System.Drawing.SystemColors.ControlText;
			appearance2.TextHAlignAsString = "Center";
			appearance2.TextVAlignAsString = "Middle";
			ultraGridColumn1.CellAppearance = appearance2;
			ultraGridColumn1.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn1.Header.Editor = null;
			ultraGridColumn1.Header.Fixed = true;
			ultraGridColumn1.MaxWidth = 148;
			ultraGridColumn1.MergedCellEvaluationType = MergedCellEvaluationType.MergeSameText;
			ultraGridColumn1.MergedCellStyle = MergedCellStyle.Always;
			ultraGridColumn1.MinWidth = 148;
			ultraGridColumn2.CellActivation = Activation.Disabled;
			appearance3.BackColor = global::System.Drawing.SystemColors.Control;
			appearance3.ForeColorDisabled = global::System.Drawing.SystemColors.ControlText;
			appearance3.TextHAlignAsString = "Center";
			appearance3.TextVAlignAsString = "Middle";
			ultraGridColumn2.CellAppearance = appearance3;
			ultraGridColumn2.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn2.Header.Editor = null;
			ultraGridColumn2.Header.Fixed = true;
			ultraGridColumn2.MaxWidth = 110;
			ultraGridColumn2.MinWidth = 110;
			ultraGridColumn3.CellActivation = Activation.Disabled;
			appearance4.BackColor = global::System.Drawing.SystemColors.Control;
			appearance4.ForeColorDisabled = global::System.Drawing.SystemColors.ControlText;
			appearance4.TextHAlignAsString = "Center";
			appearance4.TextVAlignAsString = "Middle";
			ultraGridColumn3.CellAppearance = appearance4;
			ultraGridColumn3.Header.Editor = null;
			ultraGridColumn3.Header.Fixed = true;
			ultraGridColumn3.MaxWidth = 70;
			ultraGridColumn3.MergedCellEvaluationType = MergedCellEvaluationType.MergeSameText;
			ultraGridColumn3.MergedCellStyle = MergedCellStyle.Always;
			ultraGridColumn3.MinWidth = 70;
			ultraGridColumn3.Style = ColumnStyle.DropDownList;
			ultraGridColumn4.CellActivation = Activation.Disabled;
			appearance5.BackColor = global::System.Drawing.SystemColors.Control;
			appearance5.ForeColorDisabled = global::System.Drawing.SystemColors.ControlText;
			appearance5.TextHAlignAsString = "Center";
			appearance5.TextVAlignAsString = "Middle";
			ultraGridColumn4.CellAppearance = appearance5;
			ultraGridColumn4.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay;
			ultraGridColumn4.Header.Caption = "";
			ultraGridColumn4.Header.Editor = null;
			ultraGridColumn4.Header.Fixed = true;
			ultraGridColumn4.MaxWidth = 30;
			ultraGridColumn4.MinWidth = 30;
			ultraGridColumn4.Width = 30;
			ultraGridColumn5.CellDisplayStyle = CellDisplayStyle.PlainText;
			ultraGridColumn5.MinWidth = 50;
			ultraGridColumn5.Style = ColumnStyle.DropDownList;
			ultraGridColumn5.Width = 150;
			ultraGridColumn6.MinWidth = 55;
			ultraGridColumn6.Style = ColumnStyle.DropDownList;
			ultraGridColumn6.Width = 250;
			ultraGridColumn7.Hidden = true;
			ultraGridColumn7.MinWidth = 50;
			ultraGridColumn7.Style = ColumnStyle.DropDownList;
			ultraGridColumn7.Width = 160;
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
			ultraGridColumn12.Hidden = true;
			ultraGridColumn13.Header.Editor = null;
			ultraGridColumn13.Header.VisiblePosition = 12;
			ultraGridColumn13.Hidden = true;
			ultraGridColumn14.Header.Editor = null;
			ultraGridColumn14.Header.VisiblePosition = 13;
			ultraGridColumn14.Hidden = true;
			ultraGridColumn15.Header.Editor = null;
			ultraGridColumn15.Header.VisiblePosition = 14;
			ultraGridColumn15.Hidden = true;
			ultraGridColumn15.Style = ColumnStyle.DropDownList;
			ultraGridColumn16.Header.Editor = null;
			ultraGridColumn16.Header.VisiblePosition = 15;
			ultraGridColumn16.Hidden = true;
			ultraGridColumn16.Style = ColumnStyle.DropDownList;
			ultraGridBand1.Columns.AddRange(new object[]
			{
				ultraGridColumn1, ultraGridColumn2, ultraGridColumn3, ultraGridColumn4, ultraGridColumn5, ultraGridColumn6, ultraGridColumn7, ultraGridColumn8, ultraGridColumn9, ultraGridColumn10,
				ultraGridColumn11, ultraGridColumn12, ultraGridColumn13, ultraGridColumn14, ultraGridColumn15, ultraGridColumn16
			});
			ultraGridGroup1.Key = "Group_Header";
			ultraGridGroup2.Key = "Group_Data";
			ultraGridBand1.Groups.AddRange(new UltraGridGroup[] { ultraGridGroup1, ultraGridGroup2 });
			ultraGridBand1.Override.CellClickAction = CellClickAction.CellSelect;
			ultraGridBand1.Override.CellDisplayStyle = CellDisplayStyle.FormattedText;
			ultraGridBand1.Override.CellMultiLine = DefaultableBoolean.False;
			ultraGridBand1.Override.RowSelectors = DefaultableBoolean.False;
			DemandControlInterfaceDioGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			DemandControlInterfaceDioGrid.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
			DemandControlInterfaceDioGrid.DisplayLayout.DefaultSelectedBackColor = global::System.Drawing.Color.Empty;
			DemandControlInterfaceDioGrid.DisplayLayout.DefaultSelectedForeColor = global::System.Drawing.Color.Empty;
			DemandControlInterfaceDioGrid.DisplayLayout.MaxColScrollRegions = 1;
			DemandControlInterfaceDioGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance6.AlphaLevel = 240;
			appearance6.BorderColor = global::System.Drawing.SystemColors.ControlDarkDark;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.ActiveCellAppearance = appearance6;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.AllowColSizing = AllowColSizing.Free;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
			appearance7.BorderColor = global::System.Drawing.SystemColors.ControlDarkDark;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.CellAppearance = appearance7;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.FixedHeaderIndicator = FixedHeaderIndicator.None;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.HeaderStyle = HeaderStyle.Standard;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.MaxSelectedCells = 1;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.MaxSelectedRows = 0;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.MinRowHeight = 22;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.RowSizing = RowSizing.Fixed;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.RowSizingArea = RowSizingArea.RowSelectorsOnly;
			DemandControlInterfaceDioGrid.DisplayLayout.Override.TipStyleScroll = TipStyle.Hide;
			DemandControlInterfaceDioGrid.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;
			DemandControlInterfaceDioGrid.DisplayLayout.ScrollStyle = ScrollStyle.Immediate;
			DemandControlInterfaceDioGrid.DisplayLayout.UseFixedHeaders = true;
			DemandControlInterfaceDioGrid.DisplayLayout.ViewStyle = ViewStyle.SingleBand;
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Dock = global::System.Windows.Forms.DockStyle.Fill;
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Font = new global::System.Drawing.Font("Tahoma", 9f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)128);
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Location = new global::System.Drawing.Point(0, 0);
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Name = "DemandControlInterfaceDioGrid";
			DemandControlInterfaceDioGrid.SheetKey = null;
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Size = new global::System.Drawing.Size(650, 245);
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).TabIndex = 0;
			((global::System.Windows.Forms.Control)(object)DemandControlInterfaceDioGrid).Text = "pulse";
			DemandControlInterfaceDioGrid.TextRenderingMode = TextRenderingMode.GDI;
			DemandControlInterfaceDioGrid.UseFlatMode = DefaultableBoolean.True;
			DigitalIOViewModelBindingSource.DataSource = typeof(DigitalIOViewModel);
			AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Inherit;
			Controls.Add(DemandControlInterfaceDioGrid);
			Name = "DemandControlInterfaceDioGridView";
			Size = new global::System.Drawing.Size(650, 245);
			((global::System.ComponentModel.ISupportInitialize)DemandControlInterfaceDioGrid).EndInit();
			((global::System.ComponentModel.ISupportInitialize)DigitalIOViewModelBindingSource).EndInit();
			ResumeLayout(false);
		}
	}
}
