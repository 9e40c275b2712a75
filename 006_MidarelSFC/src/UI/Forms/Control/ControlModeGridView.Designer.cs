using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control;

public class ControlModeGridView : AbstractGridView
{
  private System.ComponentModel.IContainer? components;

  private BasicGrid ControlModeGrid;
  private BindingSource ControlModeViewModelBindingSource;

  public override BasicGrid Grid => this.ControlModeGrid;

  private ControlModeViewModel[] SourceItems => this.Grid.DataSource as ControlModeViewModel[] ?? new ControlModeViewModel[0];

  private readonly string[] Keys_Mode = { nameof(ControlModeViewModel.ModeHeat), nameof(ControlModeViewModel.ModeCool), nameof(ControlModeViewModel.ModeDry), nameof(ControlModeViewModel.ModeFan), nameof(ControlModeViewModel.ModeAuto) };
  private readonly string[] Keys_Temperature = { nameof(ControlModeViewModel.TemperatureMIN), nameof(ControlModeViewModel.TemperatureMAX) };
  private readonly string[] Keys_AirCapacity = { nameof(ControlModeViewModel.AirCapacityAuto), nameof(ControlModeViewModel.AirCapacityHH), nameof(ControlModeViewModel.AirCapacityH), nameof(ControlModeViewModel.AirCapacityL), nameof(ControlModeViewModel.AirCapacityHP), nameof(ControlModeViewModel.AirCapacityLP) };
  private readonly string[] Keys_VentilationCapacity = { nameof(ControlModeViewModel.VentilationCapacityH), nameof(ControlModeViewModel.VentilationCapacityL), nameof(ControlModeViewModel.VentilationCapacityU) };
  private readonly string[] Keys_VentilationMode = { nameof(ControlModeViewModel.VentilationModeNormal), nameof(ControlModeViewModel.VentilationModeHeat), nameof(ControlModeViewModel.VentilationModeAuto), nameof(ControlModeViewModel.VentilationMode24H), nameof(ControlModeViewModel.VentilationModeNight) };
  public ControlModeGridView()
  {
    this.InitializeComponent();
    if (this.Grid == null) return;
    this.Grid.InitializeRow += Grid_InitializeRow;
    this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;
    this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
    this.Grid.KeyDown += this.Grid_KeyDownForRowMove;
  }

  private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
  {
    try
    {
      this.Grid.BeginUpdate();
      var viewModel = this.SourceItems.GetIndexItem(e.Row.Index, default(ControlModeViewModel));
      if (viewModel == null) return;
      e.Row.Hidden = !viewModel.IsParent || viewModel.IsAirToWater;
      this.UpdateEnabledCell(e.Row);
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

  private void Grid_AfterCellUpdate(object sender, CellEventArgs e) => this.OnEdited(new EventArgs());

  public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Midarel.SFC.Entity.Parameter parameter, Midarel.Entity.Settings settings)
  {
    base.Initialize(message, parameter, settings);
    this.UpdateInputRangeTemperature();
    this.AddNoHeaderLabel();
  }
  public override void SetValue()
  {
    this.TryBeginUpdate(() =>
    {
      this.Grid.DataSource = this.Settings.GetIndoors().Select(s => new ControlModeViewModel(s)).ToArray();
      this.SetHiddenColumns();
    });
  }
  public void UpdateTemperatureSettings()
  {
    this.TryBeginUpdate(() =>
    {
      this.UpdateInitializeTemperature();
      this.UpdateInputRangeTemperature();
    });
  }
  private void SetHiddenColumns()
  {
    this.Grid.GetColumn(nameof(ControlModeViewModel.InterfaceNo)).Hidden = Settings.IsBNIF();
  }
  private void UpdateEnabledCell(UltraGridRow row)
  {
    var setting = this.SourceItems[row.Index].GetSetting();
    var disabledKeys = Enumerable.Empty<string>();

    if (Settings.IsBNIF())
    {
      if (setting.IsCommonMultiHotWaterModule())
      {
        disabledKeys = Keys_Mode.Concat(Keys_AirCapacity).Concat(Keys_VentilationCapacity).Concat(Keys_VentilationMode).Concat(new[] { nameof(ControlModeViewModel.AirDirection), nameof(ControlModeViewModel.VentilationStatus) });
      }
      else if (!setting.IsMulti)
      {
        if (setting.IsCustom)
        {
          disabledKeys = Keys_VentilationCapacity.Concat(Keys_VentilationMode).Concat(new[] { nameof(ControlModeViewModel.VentilationStatus) });
        }
        else if (setting.IsHeatExchanger())
        {
          disabledKeys = Keys_Mode.Concat(Keys_Temperature).Concat(Keys_AirCapacity).Concat(new[] { nameof(ControlModeViewModel.AirDirection), nameof(ControlModeViewModel.VentilationStatus) });
        }
        else if (setting.IsResidentialRAC())
        {
          disabledKeys = Keys_VentilationCapacity.Concat(Keys_VentilationMode).Concat(new[] { nameof(ControlModeViewModel.VentilationStatus) });
        }
        else
        {
          row.SetEnabled(false);
        }
      }
    }
    else if (Settings.IsBACLocalServer())
    {
      if (setting.IsPackage())
      {
        disabledKeys = Keys_VentilationCapacity.Concat(Keys_VentilationMode).Concat(new[] { nameof(ControlModeViewModel.VentilationStatus), nameof(ControlModeViewModel.AirCapacityHP), nameof(ControlModeViewModel.AirCapacityLP) });
      }
      else if (setting.IsHeatExchanger())
      {
        disabledKeys = Keys_Mode.Concat(Keys_Temperature).Concat(Keys_AirCapacity).Concat(new[] { nameof(ControlModeViewModel.AirDirection), nameof(ControlModeViewModel.VentilationStatus) });
      }
      else if (setting.IsMulti)
      {
        if (setting.ModelType == ModelTypes.DirectExpansion)
        {
          disabledKeys = new[] { nameof(ControlModeViewModel.VentilationModeNormal), nameof(ControlModeViewModel.VentilationMode24H) };
        }
      }
      else if (setting.IsCustom)
      {
        disabledKeys = Keys_VentilationCapacity.Concat(Keys_VentilationMode).Concat(new[] { nameof(ControlModeViewModel.VentilationStatus) });
      }
      else
      {
        row.SetEnabled(false);
      }
    }

    disabledKeys.Iterate(key => row.Cells[key].SetEnabled(false));
  }
  private void UpdateInitializeTemperature()
  {
    this.SourceItems.Iterate(v =>
    {
      ControlModeEntity? entity = null;
      switch (Settings.SystemSetting.TemperatureUnit)
      {
        case TemperatureUnits.Celsius:
          entity = SettingUtility.InitializeControlModeEntity(v.GetSetting(), TemperatureUnits.Celsius, Settings.ServerType);
          break;

        case TemperatureUnits.Fahrenheit:
          entity = SettingUtility.InitializeControlModeEntity(v.GetSetting(), TemperatureUnits.Fahrenheit, Settings.ServerType);
          break;
      }
      v.TemperatureMAX = entity!.TemperatureMAX;
      v.TemperatureMIN = entity!.TemperatureMIN;
    });
  }
  private void UpdateInputRangeTemperature()
  {
    int minValue = 0, maxValue = 0;
    switch (Settings.SystemSetting.TemperatureUnit)
    {
      case TemperatureUnits.Celsius:
        minValue = -35;
        maxValue = 92;
        break;

      case TemperatureUnits.Fahrenheit:
        minValue = -31;
        maxValue = 198;
        break;
    }

    var minTemp = this.Grid.GetColumn(nameof(ControlModeViewModel.TemperatureMIN));
    minTemp.MinValue = minValue;
    minTemp.MaxValue = maxValue;

    var maxTemp = this.Grid.GetColumn(nameof(ControlModeViewModel.TemperatureMAX));
    maxTemp.MinValue = minValue;
    maxTemp.MaxValue = maxValue;
  }

  protected override void Dispose(bool disposing)
  {
    if (disposing && (components != null))
    {
      components.Dispose();
    }
    base.Dispose(disposing);
  }

  private void InitializeComponent()
  {
    this.components = new System.ComponentModel.Container();
    Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
    Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlModeViewModel", -1);
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn60 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.InterfaceNo));
    Infragistics.Win.Appearance appearance89 = new Infragistics.Win.Appearance();
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn69 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.LineAddress));
    Infragistics.Win.Appearance appearance90 = new Infragistics.Win.Appearance();
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn70 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModelNo));
    Infragistics.Win.Appearance appearance91 = new Infragistics.Win.Appearance();
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn71 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.UnitName));
    Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn72 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModeHeat));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn73 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModeCool));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn74 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModeFan));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn75 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModeDry));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn76 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.ModeAuto));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn77 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.TemperatureMIN));
    Infragistics.Win.Appearance appearance92 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance93 = new Infragistics.Win.Appearance();
    Infragistics.Win.ConditionValueAppearance conditionValueAppearance1 = new Infragistics.Win.ConditionValueAppearance(new Infragistics.Win.ICondition[] {
            ((Infragistics.Win.ICondition)(new Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.LessThan, "0", false, typeof(string))))}, new Infragistics.Win.Appearance[] {
            appearance93});
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn78 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.TemperatureMAX));
    Infragistics.Win.Appearance appearance94 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance95 = new Infragistics.Win.Appearance();
    Infragistics.Win.ConditionValueAppearance conditionValueAppearance2 = new Infragistics.Win.ConditionValueAppearance(new Infragistics.Win.ICondition[] {
            ((Infragistics.Win.ICondition)(new Infragistics.Win.OperatorCondition(Infragistics.Win.ConditionOperator.LessThan, "0", false, typeof(string))))}, new Infragistics.Win.Appearance[] {
            appearance95});
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn79 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirDirection));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn80 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityAuto));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn81 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityHH));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn82 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityH));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn83 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityL));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn84 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityHP));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn85 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.AirCapacityLP));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn86 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationStatus));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn87 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationCapacityH));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn88 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationCapacityL));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn89 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationCapacityU));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn90 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationModeNormal));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn91 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationModeHeat));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn92 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationModeAuto));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn93 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationMode24H));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn94 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.VentilationModeNight));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn95 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.IsParent));
    Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn96 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(nameof(ControlModeViewModel.IsAirToWater));
    Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup11 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Mode", 121838079);
    Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup12 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Temperature", 121838080);
    Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup13 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_AirCapacity", 121838081);
    Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup14 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_VentilationCapacity", 121838082);
    Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup15 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_VentilationMode", 121838083);
    Infragistics.Win.Appearance appearance96 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance97 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance98 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance99 = new Infragistics.Win.Appearance();
    Infragistics.Win.Appearance appearance100 = new Infragistics.Win.Appearance();
    this.ControlModeGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
    this.ControlModeViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
    ((System.ComponentModel.ISupportInitialize)(this.ControlModeGrid)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.ControlModeViewModelBindingSource)).BeginInit();
    this.SuspendLayout();
    this.ControlModeGrid.DataSource = this.ControlModeViewModelBindingSource;
    appearance10.BackColor = System.Drawing.SystemColors.AppWorkspace;
    this.ControlModeGrid.DisplayLayout.Appearance = appearance10;
    ultraGridColumn60.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
    appearance89.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
    ultraGridColumn60.CellAppearance = appearance89;
    ultraGridColumn60.Header.Editor = null;
    ultraGridColumn60.Header.Fixed = true;
    ultraGridColumn60.Header.VisiblePosition = 0;
    ultraGridColumn60.MinWidth = 20;
    ultraGridColumn60.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn60.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn60.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn60.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn60.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn60.Width = 40;
    ultraGridColumn69.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
    appearance90.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
    ultraGridColumn69.CellAppearance = appearance90;
    ultraGridColumn69.Header.Editor = null;
    ultraGridColumn69.Header.Fixed = true;
    ultraGridColumn69.Header.VisiblePosition = 1;
    ultraGridColumn69.MinWidth = 30;
    ultraGridColumn69.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn69.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn69.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn69.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn69.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn69.Width = 70;
    ultraGridColumn70.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
    appearance91.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
    ultraGridColumn70.CellAppearance = appearance91;
    ultraGridColumn70.Header.Editor = null;
    ultraGridColumn70.Header.Fixed = true;
    ultraGridColumn70.Header.VisiblePosition = 2;
    ultraGridColumn70.MinWidth = 40;
    ultraGridColumn70.RowLayoutColumnInfo.OriginX = 4;
    ultraGridColumn70.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn70.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn70.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn70.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn70.Width = 80;
    ultraGridColumn71.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
    appearance11.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
    ultraGridColumn71.CellAppearance = appearance11;
    ultraGridColumn71.Header.Editor = null;
    ultraGridColumn71.Header.Fixed = true;
    ultraGridColumn71.Header.VisiblePosition = 3;
    ultraGridColumn71.MinWidth = 40;
    ultraGridColumn71.RowLayoutColumnInfo.OriginX = 6;
    ultraGridColumn71.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn71.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn71.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn71.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn71.Width = 120;
    ultraGridColumn72.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn72.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn72.Header.Editor = null;
    ultraGridColumn72.Header.VisiblePosition = 4;
    ultraGridColumn72.MinWidth = 20;
    ultraGridColumn72.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn72.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn72.RowLayoutColumnInfo.ParentGroupIndex = 0;
    ultraGridColumn72.RowLayoutColumnInfo.ParentGroupKey = "Group_Mode";
    ultraGridColumn72.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn72.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn72.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn72.Width = 50;
    ultraGridColumn73.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn73.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn73.Header.Editor = null;
    ultraGridColumn73.Header.VisiblePosition = 5;
    ultraGridColumn73.MinWidth = 20;
    ultraGridColumn73.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn73.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn73.RowLayoutColumnInfo.ParentGroupIndex = 0;
    ultraGridColumn73.RowLayoutColumnInfo.ParentGroupKey = "Group_Mode";
    ultraGridColumn73.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn73.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn73.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn73.Width = 50;
    ultraGridColumn74.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn74.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn74.Header.Editor = null;
    ultraGridColumn74.Header.VisiblePosition = 6;
    ultraGridColumn74.MinWidth = 20;
    ultraGridColumn74.RowLayoutColumnInfo.OriginX = 4;
    ultraGridColumn74.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn74.RowLayoutColumnInfo.ParentGroupIndex = 0;
    ultraGridColumn74.RowLayoutColumnInfo.ParentGroupKey = "Group_Mode";
    ultraGridColumn74.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn74.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn74.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn74.Width = 50;
    ultraGridColumn75.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn75.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn75.Header.Editor = null;
    ultraGridColumn75.Header.VisiblePosition = 7;
    ultraGridColumn75.MinWidth = 20;
    ultraGridColumn75.RowLayoutColumnInfo.OriginX = 6;
    ultraGridColumn75.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn75.RowLayoutColumnInfo.ParentGroupIndex = 0;
    ultraGridColumn75.RowLayoutColumnInfo.ParentGroupKey = "Group_Mode";
    ultraGridColumn75.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn75.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn75.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn75.Width = 50;
    ultraGridColumn76.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn76.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn76.Header.Editor = null;
    ultraGridColumn76.Header.VisiblePosition = 8;
    ultraGridColumn76.MinWidth = 20;
    ultraGridColumn76.RowLayoutColumnInfo.OriginX = 8;
    ultraGridColumn76.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn76.RowLayoutColumnInfo.ParentGroupIndex = 0;
    ultraGridColumn76.RowLayoutColumnInfo.ParentGroupKey = "Group_Mode";
    ultraGridColumn76.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn76.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn76.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn76.Width = 50;
    appearance92.TextHAlignAsString = "Right";
    ultraGridColumn77.CellAppearance = appearance92;
    ultraGridColumn77.Header.Editor = null;
    ultraGridColumn77.Header.VisiblePosition = 9;
    ultraGridColumn77.MaxValue = 150;
    ultraGridColumn77.MinValue = -99;
    ultraGridColumn77.MinWidth = 40;
    ultraGridColumn77.PromptChar = ' ';
    ultraGridColumn77.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn77.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn77.RowLayoutColumnInfo.ParentGroupIndex = 1;
    ultraGridColumn77.RowLayoutColumnInfo.ParentGroupKey = "Group_Temperature";
    ultraGridColumn77.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn77.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn77.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer;
    appearance93.ForeColor = System.Drawing.Color.FromArgb(211, 64, 75);
    ultraGridColumn77.ValueBasedAppearance = conditionValueAppearance1;
    ultraGridColumn77.Width = 50;
    appearance94.TextHAlignAsString = "Right";
    ultraGridColumn78.CellAppearance = appearance94;
    ultraGridColumn78.Header.Editor = null;
    ultraGridColumn78.Header.VisiblePosition = 10;
    ultraGridColumn78.MaxValue = 150;
    ultraGridColumn78.MinValue = -99;
    ultraGridColumn78.MinWidth = 40;
    ultraGridColumn78.PromptChar = ' ';
    ultraGridColumn78.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn78.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn78.RowLayoutColumnInfo.ParentGroupIndex = 1;
    ultraGridColumn78.RowLayoutColumnInfo.ParentGroupKey = "Group_Temperature";
    ultraGridColumn78.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn78.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn78.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer;
    appearance95.ForeColor = System.Drawing.Color.FromArgb(211, 64, 75);
    ultraGridColumn78.ValueBasedAppearance = conditionValueAppearance2;
    ultraGridColumn78.Width = 50;
    ultraGridColumn79.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn79.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn79.Header.Editor = null;
    ultraGridColumn79.Header.VisiblePosition = 11;
    ultraGridColumn79.MinWidth = 20;
    ultraGridColumn79.RowLayoutColumnInfo.OriginX = 22;
    ultraGridColumn79.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn79.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn79.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn79.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn79.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn79.Width = 50;
    ultraGridColumn80.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn80.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn80.Header.Editor = null;
    ultraGridColumn80.Header.VisiblePosition = 12;
    ultraGridColumn80.MinWidth = 20;
    ultraGridColumn80.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn80.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn80.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn80.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn80.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn80.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn80.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn80.Width = 50;
    ultraGridColumn81.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn81.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn81.Header.Editor = null;
    ultraGridColumn81.Header.VisiblePosition = 13;
    ultraGridColumn81.MinWidth = 20;
    ultraGridColumn81.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn81.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn81.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn81.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn81.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn81.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn81.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn81.Width = 50;
    ultraGridColumn82.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn82.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn82.Header.Editor = null;
    ultraGridColumn82.Header.VisiblePosition = 14;
    ultraGridColumn82.MinWidth = 20;
    ultraGridColumn82.RowLayoutColumnInfo.OriginX = 4;
    ultraGridColumn82.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn82.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn82.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn82.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn82.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn82.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn82.Width = 50;
    ultraGridColumn83.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn83.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn83.Header.Editor = null;
    ultraGridColumn83.Header.VisiblePosition = 15;
    ultraGridColumn83.MinWidth = 20;
    ultraGridColumn83.RowLayoutColumnInfo.OriginX = 6;
    ultraGridColumn83.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn83.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn83.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn83.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn83.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn83.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn83.Width = 50;
    ultraGridColumn84.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn84.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn84.Header.Editor = null;
    ultraGridColumn84.Header.VisiblePosition = 16;
    ultraGridColumn84.MinWidth = 20;
    ultraGridColumn84.RowLayoutColumnInfo.OriginX = 8;
    ultraGridColumn84.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn84.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn84.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn84.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn84.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn84.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn84.Width = 50;
    ultraGridColumn85.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn85.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn85.Header.Editor = null;
    ultraGridColumn85.Header.VisiblePosition = 17;
    ultraGridColumn85.MinWidth = 20;
    ultraGridColumn85.RowLayoutColumnInfo.OriginX = 10;
    ultraGridColumn85.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn85.RowLayoutColumnInfo.ParentGroupIndex = 2;
    ultraGridColumn85.RowLayoutColumnInfo.ParentGroupKey = "Group_AirCapacity";
    ultraGridColumn85.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn85.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn85.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn85.Width = 50;
    ultraGridColumn86.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn86.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn86.Header.Editor = null;
    ultraGridColumn86.Header.VisiblePosition = 18;
    ultraGridColumn86.MinWidth = 20;
    ultraGridColumn86.RowLayoutColumnInfo.OriginX = 36;
    ultraGridColumn86.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn86.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
    ultraGridColumn86.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn86.RowLayoutColumnInfo.SpanY = 4;
    ultraGridColumn86.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn86.Width = 60;
    ultraGridColumn87.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn87.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn87.Header.Editor = null;
    ultraGridColumn87.Header.VisiblePosition = 19;
    ultraGridColumn87.MinWidth = 20;
    ultraGridColumn87.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn87.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn87.RowLayoutColumnInfo.ParentGroupIndex = 3;
    ultraGridColumn87.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationCapacity";
    ultraGridColumn87.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn87.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn87.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn87.Width = 50;
    ultraGridColumn88.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn88.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn88.Header.Editor = null;
    ultraGridColumn88.Header.VisiblePosition = 20;
    ultraGridColumn88.MinWidth = 20;
    ultraGridColumn88.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn88.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn88.RowLayoutColumnInfo.ParentGroupIndex = 3;
    ultraGridColumn88.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationCapacity";
    ultraGridColumn88.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn88.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn88.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn88.Width = 50;
    ultraGridColumn89.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn89.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn89.Header.Editor = null;
    ultraGridColumn89.Header.VisiblePosition = 21;
    ultraGridColumn89.MinWidth = 20;
    ultraGridColumn89.RowLayoutColumnInfo.OriginX = 4;
    ultraGridColumn89.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn89.RowLayoutColumnInfo.ParentGroupIndex = 3;
    ultraGridColumn89.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationCapacity";
    ultraGridColumn89.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn89.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn89.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn89.Width = 60;
    ultraGridColumn90.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn90.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn90.Header.Editor = null;
    ultraGridColumn90.Header.VisiblePosition = 22;
    ultraGridColumn90.MinWidth = 20;
    ultraGridColumn90.RowLayoutColumnInfo.OriginX = 0;
    ultraGridColumn90.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn90.RowLayoutColumnInfo.ParentGroupIndex = 4;
    ultraGridColumn90.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationMode";
    ultraGridColumn90.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn90.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn90.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn90.Width = 50;
    ultraGridColumn91.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn91.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn91.Header.Editor = null;
    ultraGridColumn91.Header.VisiblePosition = 23;
    ultraGridColumn91.MinWidth = 20;
    ultraGridColumn91.RowLayoutColumnInfo.OriginX = 2;
    ultraGridColumn91.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn91.RowLayoutColumnInfo.ParentGroupIndex = 4;
    ultraGridColumn91.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationMode";
    ultraGridColumn91.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn91.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn91.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn91.Width = 50;
    ultraGridColumn92.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn92.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn92.Header.Editor = null;
    ultraGridColumn92.Header.VisiblePosition = 24;
    ultraGridColumn92.MinWidth = 20;
    ultraGridColumn92.RowLayoutColumnInfo.OriginX = 4;
    ultraGridColumn92.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn92.RowLayoutColumnInfo.ParentGroupIndex = 4;
    ultraGridColumn92.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationMode";
    ultraGridColumn92.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn92.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn92.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn92.Width = 50;
    ultraGridColumn93.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn93.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn93.Header.Editor = null;
    ultraGridColumn93.Header.VisiblePosition = 25;
    ultraGridColumn93.MinWidth = 20;
    ultraGridColumn93.RowLayoutColumnInfo.OriginX = 6;
    ultraGridColumn93.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn93.RowLayoutColumnInfo.ParentGroupIndex = 4;
    ultraGridColumn93.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationMode";
    ultraGridColumn93.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn93.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn93.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn93.Width = 50;
    ultraGridColumn94.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
    ultraGridColumn94.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
    ultraGridColumn94.Header.Editor = null;
    ultraGridColumn94.Header.VisiblePosition = 26;
    ultraGridColumn94.MinWidth = 20;
    ultraGridColumn94.RowLayoutColumnInfo.OriginX = 8;
    ultraGridColumn94.RowLayoutColumnInfo.OriginY = 0;
    ultraGridColumn94.RowLayoutColumnInfo.ParentGroupIndex = 4;
    ultraGridColumn94.RowLayoutColumnInfo.ParentGroupKey = "Group_VentilationMode";
    ultraGridColumn94.RowLayoutColumnInfo.SpanX = 2;
    ultraGridColumn94.RowLayoutColumnInfo.SpanY = 2;
    ultraGridColumn94.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
    ultraGridColumn94.Width = 60;
    ultraGridColumn95.Header.Editor = null;
    ultraGridColumn95.Header.VisiblePosition = 27;
    ultraGridColumn95.Hidden = true;
    ultraGridColumn96.Header.Editor = null;
    ultraGridColumn96.Header.VisiblePosition = 28;
    ultraGridColumn96.Hidden = true;
    ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn60,
            ultraGridColumn69,
            ultraGridColumn70,
            ultraGridColumn71,
            ultraGridColumn72,
            ultraGridColumn73,
            ultraGridColumn74,
            ultraGridColumn75,
            ultraGridColumn76,
            ultraGridColumn77,
            ultraGridColumn78,
            ultraGridColumn79,
            ultraGridColumn80,
            ultraGridColumn81,
            ultraGridColumn82,
            ultraGridColumn83,
            ultraGridColumn84,
            ultraGridColumn85,
            ultraGridColumn86,
            ultraGridColumn87,
            ultraGridColumn88,
            ultraGridColumn89,
            ultraGridColumn90,
            ultraGridColumn91,
            ultraGridColumn92,
            ultraGridColumn93,
            ultraGridColumn94,
            ultraGridColumn95,
            ultraGridColumn96});
    ultraGridGroup11.Key = "Group_Mode";
    ultraGridGroup11.RowLayoutGroupInfo.OriginX = 8;
    ultraGridGroup11.RowLayoutGroupInfo.OriginY = 0;
    ultraGridGroup11.RowLayoutGroupInfo.SpanX = 10;
    ultraGridGroup11.RowLayoutGroupInfo.SpanY = 4;
    ultraGridGroup12.Key = "Group_Temperature";
    ultraGridGroup12.RowLayoutGroupInfo.OriginX = 18;
    ultraGridGroup12.RowLayoutGroupInfo.OriginY = 0;
    ultraGridGroup12.RowLayoutGroupInfo.SpanX = 4;
    ultraGridGroup12.RowLayoutGroupInfo.SpanY = 4;
    ultraGridGroup13.Key = "Group_AirCapacity";
    ultraGridGroup13.RowLayoutGroupInfo.OriginX = 24;
    ultraGridGroup13.RowLayoutGroupInfo.OriginY = 0;
    ultraGridGroup13.RowLayoutGroupInfo.SpanX = 12;
    ultraGridGroup13.RowLayoutGroupInfo.SpanY = 4;
    ultraGridGroup14.Key = "Group_VentilationCapacity";
    ultraGridGroup14.RowLayoutGroupInfo.OriginX = 38;
    ultraGridGroup14.RowLayoutGroupInfo.OriginY = 0;
    ultraGridGroup14.RowLayoutGroupInfo.SpanX = 6;
    ultraGridGroup14.RowLayoutGroupInfo.SpanY = 4;
    ultraGridGroup15.Key = "Group_VentilationMode";
    ultraGridGroup15.RowLayoutGroupInfo.OriginX = 44;
    ultraGridGroup15.RowLayoutGroupInfo.OriginY = 0;
    ultraGridGroup15.RowLayoutGroupInfo.SpanX = 10;
    ultraGridGroup15.RowLayoutGroupInfo.SpanY = 4;
    ultraGridBand3.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup11,
            ultraGridGroup12,
            ultraGridGroup13,
            ultraGridGroup14,
            ultraGridGroup15});
    appearance96.TextHAlignAsString = "Center";
    appearance96.TextVAlignAsString = "Middle";
    ultraGridBand3.Override.CellAppearance = appearance96;
    ultraGridBand3.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
    ultraGridBand3.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
    ultraGridBand3.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
    appearance97.TextHAlignAsString = "Center";
    appearance97.TextVAlignAsString = "Middle";
    ultraGridBand3.Override.RowSelectorAppearance = appearance97;
    ultraGridBand3.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
    ultraGridBand3.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
    ultraGridBand3.Override.RowSelectorWidth = 30;
    ultraGridBand3.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
    this.ControlModeGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
    this.ControlModeGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
    this.ControlModeGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
    this.ControlModeGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
    this.ControlModeGrid.DisplayLayout.MaxColScrollRegions = 1;
    this.ControlModeGrid.DisplayLayout.MaxRowScrollRegions = 1;
    appearance98.AlphaLevel = ((short)(240));
    appearance98.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
    this.ControlModeGrid.DisplayLayout.Override.ActiveCellAppearance = appearance98;
    this.ControlModeGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
    this.ControlModeGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
    this.ControlModeGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
    this.ControlModeGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
    this.ControlModeGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
    this.ControlModeGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
    this.ControlModeGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.None;
    appearance99.BorderColor = System.Drawing.SystemColors.ControlDark;
    this.ControlModeGrid.DisplayLayout.Override.CellAppearance = appearance99;
    appearance100.TextHAlignAsString = "Left";
    this.ControlModeGrid.DisplayLayout.Override.EditCellAppearance = appearance100;
    this.ControlModeGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
    this.ControlModeGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
    this.ControlModeGrid.DisplayLayout.Override.MaxSelectedCells = 1;
    this.ControlModeGrid.DisplayLayout.Override.MaxSelectedRows = 0;
    this.ControlModeGrid.DisplayLayout.Override.MinRowHeight = 22;
    this.ControlModeGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
    this.ControlModeGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
    this.ControlModeGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
    this.ControlModeGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
    this.ControlModeGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
    this.ControlModeGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
    this.ControlModeGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
    this.ControlModeGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
    this.ControlModeGrid.DisplayLayout.UseFixedHeaders = true;
    this.ControlModeGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
    this.ControlModeGrid.Dock = System.Windows.Forms.DockStyle.Fill;
    this.ControlModeGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
    this.ControlModeGrid.Location = new System.Drawing.Point(0, 0);
    this.ControlModeGrid.Name = "ControlModeGrid";
    this.ControlModeGrid.SheetKey = null;
    this.ControlModeGrid.Size = new System.Drawing.Size(650, 245);
    this.ControlModeGrid.TabIndex = 0;
    this.ControlModeGrid.Text = "control_mode";
    this.ControlModeGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
    this.ControlModeGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
    this.ControlModeViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.ControlModeViewModel);
    this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
    this.Controls.Add(this.ControlModeGrid);
    this.Name = "ControlModeGridView";
    this.Size = new System.Drawing.Size(650, 245);
    ((System.ComponentModel.ISupportInitialize)(this.ControlModeGrid)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.ControlModeViewModelBindingSource)).EndInit();
    this.ResumeLayout(false);
  }
}
