/*
 * Shows the user-range indoor capacity entries of an IndoorModel in a grid and keeps
 * IndoorModel.Capacity and the grid's array data source in step. The constructor wires the grid
 * events, but no rows appear until SetValue assigns an array of view models. Add, Remove and Copy
 * change IndoorModel.Capacity and then assign a fresh array so the grid rebinds. BeforeCellUpdate
 * cancels numbers outside the user range and duplicate numbers or names. InitializeRow and
 * AfterCellUpdate enable or disable the unit-type check boxes of a row by the exclusion rules in
 * ChangeUnitTypeEnabled.
 */
using System;
using System.Collections.Generic;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using Infragistics.Shared;
using VALRIVIA.Framework.Collections;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;

namespace Midarel.SFC.UI.Forms.Control {

    /// <summary>
    /// 室内機編集グリッドビュー
    /// </summary>
    public class IndoorModelEditorGridView : AbstractGridView {

        #region Designer に配置したコード

        /// <summary>
        /// Owns the binding source, which is created with this container, so Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private BasicGrid IndoorCapacityGrid;
        /// <summary>
        /// Only the designer binding; SetValue replaces the grid's data source with a plain array.
        /// </summary>
        private System.Windows.Forms.BindingSource IndoorCapacityViewModelBindingSource;


        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            // Container-held components are released only on an explicit dispose, not from a
            // finalizer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("IndoorCapacityViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_Mini", -1, null, 1788663735, 0, 0);
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SMMS", -1, null, 1788663735, 1, 0);
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SHRM", -1, null, 1788663735, 2, 0);
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_DISDI", -1, null, 1788663735, 3, 0);
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SMMSI", -1, null, 1788663735, 4, 0);
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_Other", -1, null, 1788663735, 5, 0);
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SHRMI", -1, null, 1788663735, 6, 0);
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SMMSE", -1, null, 1788663735, 7, 0);
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SHRME", -1, null, 1788663735, 8, 0);
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_MiniSMMSE", -1, null, 1788663735, 9, 0);
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SMMS7", -1, null, 1788663735, 10, 0);
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn36 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitType_SMMSU");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutdoorNo");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel1", -1, null, 1788663751, 0, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel2", -1, null, 1788663751, 1, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel3", -1, null, 1788663751, 2, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinedModel4", -1, null, 1788663751, 3, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("HorsePower");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerConsumption");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TccLinkDecisionType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsEditable");
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("UnitType", 1788663735);
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("CombineModel", 1788663751);
            Infragistics.Win.UltraWinGrid.RowLayout rowLayout1 = new Infragistics.Win.UltraWinGrid.RowLayout("indoor1");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo1 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "No", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo2 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Name", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo3 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_Mini", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo4 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMS", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo5 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRM", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo6 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_DISDI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo7 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo8 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_Other", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo9 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRMI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo10 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSE", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo11 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRME", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo12 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_MiniSMMSE", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo13 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMS7", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo14 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSU", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo15 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "OutdoorNo", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo16 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel1", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo17 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel2", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo18 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel3", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo19 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel4", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo20 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "HorsePower", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo21 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PowerConsumption", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo22 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TccLinkDecisionType", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo23 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "IsEditable", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo24 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "UnitType", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo25 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "CombineModel", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayout rowLayout2 = new Infragistics.Win.UltraWinGrid.RowLayout("indoor2");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo26 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "No", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo27 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Name", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo28 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_Mini", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo29 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMS", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo30 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRM", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo31 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_DISDI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo32 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo33 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_Other", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo34 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRMI", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo35 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSE", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo36 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SHRME", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo37 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_MiniSMMSE", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo38 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMS7", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo39 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UnitType_SMMSU", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo40 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "OutdoorNo", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo41 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel1", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo42 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel2", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo43 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel3", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo44 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CombinedModel4", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo45 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "HorsePower", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo46 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PowerConsumption", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo47 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TccLinkDecisionType", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo48 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "IsEditable", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo49 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "UnitType", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo50 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "CombineModel", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            this.IndoorCapacityGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.IndoorCapacityViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.IndoorCapacityGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorCapacityViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // IndoorCapacityGrid
            // 
            this.IndoorCapacityGrid.DataSource = this.IndoorCapacityViewModelBindingSource;
            appearance15.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.IndoorCapacityGrid.DisplayLayout.Appearance = appearance15;
            appearance3.TextHAlignAsString = "Right";
            ultraGridColumn1.CellAppearance = appearance3;
            ultraGridColumn1.Header.Caption = "no";
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MaskInput = "nnnnn";
            ultraGridColumn1.MaxValue = 99999;
            ultraGridColumn1.MinValue = 0;
            ultraGridColumn1.PromptChar = ' ';
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn1.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.MaskedEdit;
            ultraGridColumn1.Width = 50;
            ultraGridColumn2.Header.Caption = "name";
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn2.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn2.Width = 120;
            ultraGridColumn3.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance4.FontData.SizeInPoints = 7.5F;
            ultraGridColumn3.Header.Appearance = appearance4;
            ultraGridColumn3.Header.Caption = "mini";
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn3.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn3.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn3.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn3.Width = 50;
            ultraGridColumn4.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance5.FontData.SizeInPoints = 7.5F;
            ultraGridColumn4.Header.Appearance = appearance5;
            ultraGridColumn4.Header.Caption = "smms";
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn4.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn4.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn4.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn4.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn4.Width = 50;
            ultraGridColumn5.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn5.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance6.FontData.SizeInPoints = 7.5F;
            ultraGridColumn5.Header.Appearance = appearance6;
            ultraGridColumn5.Header.Caption = "shrm";
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn5.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn5.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn5.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn5.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn5.Width = 50;
            ultraGridColumn6.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn6.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance7.FontData.SizeInPoints = 7.5F;
            ultraGridColumn6.Header.Appearance = appearance7;
            ultraGridColumn6.Header.Caption = "di";
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn6.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn6.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn6.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn6.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn6.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn6.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn6.Width = 50;
            ultraGridColumn7.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn7.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance8.FontData.SizeInPoints = 7.5F;
            ultraGridColumn7.Header.Appearance = appearance8;
            ultraGridColumn7.Header.Caption = "smmsi";
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.RowLayoutColumnInfo.OriginX = 8;
            ultraGridColumn7.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn7.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn7.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn7.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn7.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn7.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn7.Width = 50;
            ultraGridColumn8.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn8.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance9.FontData.SizeInPoints = 7.5F;
            ultraGridColumn8.Header.Appearance = appearance9;
            ultraGridColumn8.Header.Caption = "other";
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.RowLayoutColumnInfo.OriginX = 10;
            ultraGridColumn8.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn8.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn8.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn8.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn8.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn8.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn8.Width = 50;
            ultraGridColumn9.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn9.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance10.FontData.SizeInPoints = 7.5F;
            ultraGridColumn9.Header.Appearance = appearance10;
            ultraGridColumn9.Header.Caption = "shrmi";
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.RowLayoutColumnInfo.OriginX = 12;
            ultraGridColumn9.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn9.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn9.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn9.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn9.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn9.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn9.Width = 50;
            ultraGridColumn10.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn10.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance11.FontData.SizeInPoints = 7.5F;
            ultraGridColumn10.Header.Appearance = appearance11;
            ultraGridColumn10.Header.Caption = "smmse";
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.RowLayoutColumnInfo.OriginX = 14;
            ultraGridColumn10.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn10.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn10.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn10.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn10.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn10.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn10.Width = 50;
            ultraGridColumn11.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn11.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance12.FontData.SizeInPoints = 7.5F;
            ultraGridColumn11.Header.Appearance = appearance12;
            ultraGridColumn11.Header.Caption = "shrme";
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.RowLayoutColumnInfo.OriginX = 16;
            ultraGridColumn11.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn11.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn11.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn11.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn11.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn11.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn11.Width = 50;
            ultraGridColumn12.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn12.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance13.FontData.SizeInPoints = 6F;
            ultraGridColumn12.Header.Appearance = appearance13;
            ultraGridColumn12.Header.Caption = "minie";
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.RowLayoutColumnInfo.OriginX = 18;
            ultraGridColumn12.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn12.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn12.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn12.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn12.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn12.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn12.Width = 50;
            ultraGridColumn13.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn13.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance14.FontData.SizeInPoints = 7.5F;
            ultraGridColumn13.Header.Appearance = appearance14;
            ultraGridColumn13.Header.Caption = "smms7";
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.RowLayoutColumnInfo.OriginX = 20;
            ultraGridColumn13.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn13.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn13.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn13.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn13.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn13.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn13.Width = 50;
            ultraGridColumn36.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn36.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            appearance16.FontData.SizeInPoints = 7.5F;
            ultraGridColumn36.Header.Appearance = appearance16;
            ultraGridColumn36.Header.Caption = "smmsu";
            ultraGridColumn36.Header.Editor = null;
            ultraGridColumn36.Header.VisiblePosition = 13;
            ultraGridColumn36.RowLayoutColumnInfo.OriginX = 22;
            ultraGridColumn36.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn36.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn36.RowLayoutColumnInfo.ParentGroupKey = "UnitType";
            ultraGridColumn36.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn36.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn36.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn36.Width = 50;
            appearance17.TextHAlignAsString = "Right";
            ultraGridColumn14.CellAppearance = appearance17;
            ultraGridColumn14.Header.Caption = "outdoor no";
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 14;
            ultraGridColumn14.MaskInput = "nnnnn";
            ultraGridColumn14.MaxValue = 99999;
            ultraGridColumn14.MinValue = 0;
            ultraGridColumn14.PromptChar = ' ';
            ultraGridColumn14.RowLayoutColumnInfo.OriginX = 28;
            ultraGridColumn14.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn14.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn14.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn14.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn14.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.MaskedEdit;
            ultraGridColumn14.Width = 120;
            ultraGridColumn15.Header.Caption = "1";
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn15.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn15.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn15.RowLayoutColumnInfo.ParentGroupKey = "CombineModel";
            ultraGridColumn15.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn15.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn15.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn15.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn15.Width = 65;
            ultraGridColumn16.Header.Caption = "2";
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn16.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn16.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn16.RowLayoutColumnInfo.ParentGroupKey = "CombineModel";
            ultraGridColumn16.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn16.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn16.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn16.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn16.Width = 65;
            ultraGridColumn17.Header.Caption = "3";
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn17.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn17.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn17.RowLayoutColumnInfo.ParentGroupKey = "CombineModel";
            ultraGridColumn17.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn17.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn17.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn17.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn17.Width = 65;
            ultraGridColumn18.Header.Caption = "4";
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn18.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn18.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn18.RowLayoutColumnInfo.ParentGroupKey = "CombineModel";
            ultraGridColumn18.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 10);
            ultraGridColumn18.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn18.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn18.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn18.Width = 65;
            appearance18.TextHAlignAsString = "Right";
            ultraGridColumn19.CellAppearance = appearance18;
            ultraGridColumn19.Format = "###0.00";
            ultraGridColumn19.Header.Caption = "horse power";
            ultraGridColumn19.Header.Editor = null;
            ultraGridColumn19.Header.VisiblePosition = 19;
            ultraGridColumn19.MaskInput = "nnnn.nn";
            ultraGridColumn19.MaxValue = 9999.99D;
            ultraGridColumn19.MinValue = 0D;
            ultraGridColumn19.PromptChar = ' ';
            ultraGridColumn19.RowLayoutColumnInfo.OriginX = 38;
            ultraGridColumn19.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn19.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn19.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn19.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn19.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleWithSpin;
            ultraGridColumn19.Width = 95;
            appearance19.TextHAlignAsString = "Right";
            ultraGridColumn20.CellAppearance = appearance19;
            ultraGridColumn20.Format = "###0.000";
            ultraGridColumn20.Header.Caption = "power consumption";
            ultraGridColumn20.Header.Editor = null;
            ultraGridColumn20.Header.VisiblePosition = 20;
            ultraGridColumn20.MaskInput = "nnnn.nnn";
            ultraGridColumn20.MaxValue = 9999.999D;
            ultraGridColumn20.MinValue = 0D;
            ultraGridColumn20.PromptChar = ' ';
            ultraGridColumn20.RowLayoutColumnInfo.OriginX = 40;
            ultraGridColumn20.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn20.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn20.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn20.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn20.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleWithSpin;
            ultraGridColumn20.Width = 105;
            ultraGridColumn21.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn21.Header.Editor = null;
            ultraGridColumn21.Header.VisiblePosition = 21;
            ultraGridColumn21.RowLayoutColumnInfo.OriginX = 42;
            ultraGridColumn21.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn21.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 41);
            ultraGridColumn21.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn21.RowLayoutColumnInfo.SpanY = 3;
            ultraGridColumn21.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            ultraGridColumn22.Header.Editor = null;
            ultraGridColumn22.Header.VisiblePosition = 22;
            ultraGridColumn22.Hidden = true;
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
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn36,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22});
            appearance20.TextHAlignAsString = "Center";
            ultraGridGroup1.Header.Appearance = appearance20;
            ultraGridGroup1.Header.Editor = null;
            ultraGridGroup1.Key = "UnitType";
            ultraGridGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 4;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(0, 21);
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 24;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 3;
            ultraGridGroup2.Key = "CombineModel";
            ultraGridGroup2.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup2.RowLayoutGroupInfo.OriginX = 30;
            ultraGridGroup2.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup2.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(0, 21);
            ultraGridGroup2.RowLayoutGroupInfo.SpanX = 8;
            ultraGridGroup2.RowLayoutGroupInfo.SpanY = 3;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1,
            ultraGridGroup2});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            rowLayoutColumnInfo1.OriginX = 0;
            rowLayoutColumnInfo1.OriginY = 0;
            rowLayoutColumnInfo1.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo1.SpanX = 2;
            rowLayoutColumnInfo1.SpanY = 2;
            rowLayoutColumnInfo2.OriginX = 2;
            rowLayoutColumnInfo2.OriginY = 0;
            rowLayoutColumnInfo2.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo2.SpanX = 2;
            rowLayoutColumnInfo2.SpanY = 2;
            rowLayoutColumnInfo3.OriginX = 0;
            rowLayoutColumnInfo3.OriginY = 0;
            rowLayoutColumnInfo3.ParentGroupIndex = 0;
            rowLayoutColumnInfo3.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo3.SpanX = 2;
            rowLayoutColumnInfo3.SpanY = 2;
            rowLayoutColumnInfo4.OriginX = 2;
            rowLayoutColumnInfo4.OriginY = 0;
            rowLayoutColumnInfo4.ParentGroupIndex = 0;
            rowLayoutColumnInfo4.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo4.SpanX = 2;
            rowLayoutColumnInfo4.SpanY = 2;
            rowLayoutColumnInfo5.OriginX = 4;
            rowLayoutColumnInfo5.OriginY = 0;
            rowLayoutColumnInfo5.ParentGroupIndex = 0;
            rowLayoutColumnInfo5.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo5.SpanX = 2;
            rowLayoutColumnInfo5.SpanY = 2;
            rowLayoutColumnInfo6.OriginX = 6;
            rowLayoutColumnInfo6.OriginY = 0;
            rowLayoutColumnInfo6.ParentGroupIndex = 0;
            rowLayoutColumnInfo6.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo6.SpanX = 2;
            rowLayoutColumnInfo6.SpanY = 2;
            rowLayoutColumnInfo7.OriginX = 8;
            rowLayoutColumnInfo7.OriginY = 0;
            rowLayoutColumnInfo7.ParentGroupIndex = 0;
            rowLayoutColumnInfo7.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo7.SpanX = 2;
            rowLayoutColumnInfo7.SpanY = 2;
            rowLayoutColumnInfo8.OriginX = 10;
            rowLayoutColumnInfo8.OriginY = 0;
            rowLayoutColumnInfo8.ParentGroupIndex = 0;
            rowLayoutColumnInfo8.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo8.SpanX = 2;
            rowLayoutColumnInfo8.SpanY = 2;
            rowLayoutColumnInfo9.OriginX = 12;
            rowLayoutColumnInfo9.OriginY = 0;
            rowLayoutColumnInfo9.ParentGroupIndex = 0;
            rowLayoutColumnInfo9.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo9.SpanX = 2;
            rowLayoutColumnInfo9.SpanY = 2;
            rowLayoutColumnInfo10.OriginX = 14;
            rowLayoutColumnInfo10.OriginY = 0;
            rowLayoutColumnInfo10.ParentGroupIndex = 0;
            rowLayoutColumnInfo10.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo10.SpanX = 2;
            rowLayoutColumnInfo10.SpanY = 2;
            rowLayoutColumnInfo11.OriginX = 16;
            rowLayoutColumnInfo11.OriginY = 0;
            rowLayoutColumnInfo11.ParentGroupIndex = 0;
            rowLayoutColumnInfo11.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo11.SpanX = 2;
            rowLayoutColumnInfo11.SpanY = 2;
            rowLayoutColumnInfo12.OriginX = 18;
            rowLayoutColumnInfo12.OriginY = 0;
            rowLayoutColumnInfo12.ParentGroupIndex = 0;
            rowLayoutColumnInfo12.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo12.SpanX = 2;
            rowLayoutColumnInfo12.SpanY = 2;
            rowLayoutColumnInfo13.OriginX = 20;
            rowLayoutColumnInfo13.OriginY = 0;
            rowLayoutColumnInfo13.ParentGroupIndex = 0;
            rowLayoutColumnInfo13.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo13.SpanX = 2;
            rowLayoutColumnInfo13.SpanY = 2;
            rowLayoutColumnInfo15.OriginX = 26;
            rowLayoutColumnInfo15.OriginY = 0;
            rowLayoutColumnInfo15.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo15.SpanX = 2;
            rowLayoutColumnInfo15.SpanY = 2;
            rowLayoutColumnInfo16.OriginX = 0;
            rowLayoutColumnInfo16.OriginY = 0;
            rowLayoutColumnInfo16.ParentGroupIndex = 1;
            rowLayoutColumnInfo16.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo16.SpanX = 2;
            rowLayoutColumnInfo16.SpanY = 2;
            rowLayoutColumnInfo17.OriginX = 2;
            rowLayoutColumnInfo17.OriginY = 0;
            rowLayoutColumnInfo17.ParentGroupIndex = 1;
            rowLayoutColumnInfo17.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo17.SpanX = 2;
            rowLayoutColumnInfo17.SpanY = 2;
            rowLayoutColumnInfo18.OriginX = 4;
            rowLayoutColumnInfo18.OriginY = 0;
            rowLayoutColumnInfo18.ParentGroupIndex = 1;
            rowLayoutColumnInfo18.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo18.SpanX = 2;
            rowLayoutColumnInfo18.SpanY = 2;
            rowLayoutColumnInfo19.OriginX = 6;
            rowLayoutColumnInfo19.OriginY = 0;
            rowLayoutColumnInfo19.ParentGroupIndex = 1;
            rowLayoutColumnInfo19.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo19.SpanX = 2;
            rowLayoutColumnInfo19.SpanY = 2;
            rowLayoutColumnInfo20.OriginX = 36;
            rowLayoutColumnInfo20.OriginY = 0;
            rowLayoutColumnInfo20.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo20.SpanX = 2;
            rowLayoutColumnInfo20.SpanY = 2;
            rowLayoutColumnInfo21.OriginX = 38;
            rowLayoutColumnInfo21.OriginY = 0;
            rowLayoutColumnInfo21.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo21.SpanX = 2;
            rowLayoutColumnInfo21.SpanY = 2;
            rowLayout1.ColumnInfos.AddRange(new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo[] {
            rowLayoutColumnInfo1,
            rowLayoutColumnInfo2,
            rowLayoutColumnInfo3,
            rowLayoutColumnInfo4,
            rowLayoutColumnInfo5,
            rowLayoutColumnInfo6,
            rowLayoutColumnInfo7,
            rowLayoutColumnInfo8,
            rowLayoutColumnInfo9,
            rowLayoutColumnInfo10,
            rowLayoutColumnInfo11,
            rowLayoutColumnInfo12,
            rowLayoutColumnInfo13,
            rowLayoutColumnInfo14,
            rowLayoutColumnInfo15,
            rowLayoutColumnInfo16,
            rowLayoutColumnInfo17,
            rowLayoutColumnInfo18,
            rowLayoutColumnInfo19,
            rowLayoutColumnInfo20,
            rowLayoutColumnInfo21,
            rowLayoutColumnInfo22,
            rowLayoutColumnInfo23,
            rowLayoutColumnInfo24,
            rowLayoutColumnInfo25});
            rowLayout1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            rowLayoutColumnInfo26.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            rowLayoutColumnInfo26.OriginX = 0;
            rowLayoutColumnInfo26.OriginY = 0;
            rowLayoutColumnInfo26.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo26.SpanX = 2;
            rowLayoutColumnInfo26.SpanY = 2;
            rowLayoutColumnInfo27.OriginX = 2;
            rowLayoutColumnInfo27.OriginY = 0;
            rowLayoutColumnInfo27.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo27.SpanX = 2;
            rowLayoutColumnInfo27.SpanY = 2;
            rowLayoutColumnInfo28.OriginX = 0;
            rowLayoutColumnInfo28.OriginY = 0;
            rowLayoutColumnInfo28.ParentGroupIndex = 0;
            rowLayoutColumnInfo28.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo28.SpanX = 2;
            rowLayoutColumnInfo28.SpanY = 2;
            rowLayoutColumnInfo29.OriginX = 2;
            rowLayoutColumnInfo29.OriginY = 0;
            rowLayoutColumnInfo29.ParentGroupIndex = 0;
            rowLayoutColumnInfo29.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo29.SpanX = 2;
            rowLayoutColumnInfo29.SpanY = 2;
            rowLayoutColumnInfo30.OriginX = 4;
            rowLayoutColumnInfo30.OriginY = 0;
            rowLayoutColumnInfo30.ParentGroupIndex = 0;
            rowLayoutColumnInfo30.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo30.SpanX = 2;
            rowLayoutColumnInfo30.SpanY = 2;
            rowLayoutColumnInfo31.OriginX = 6;
            rowLayoutColumnInfo31.OriginY = 0;
            rowLayoutColumnInfo31.ParentGroupIndex = 0;
            rowLayoutColumnInfo31.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo31.SpanX = 2;
            rowLayoutColumnInfo31.SpanY = 2;
            rowLayoutColumnInfo32.OriginX = 8;
            rowLayoutColumnInfo32.OriginY = 0;
            rowLayoutColumnInfo32.ParentGroupIndex = 0;
            rowLayoutColumnInfo32.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo32.SpanX = 2;
            rowLayoutColumnInfo32.SpanY = 2;
            rowLayoutColumnInfo33.OriginX = 10;
            rowLayoutColumnInfo33.OriginY = 0;
            rowLayoutColumnInfo33.ParentGroupIndex = 0;
            rowLayoutColumnInfo33.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo33.SpanX = 2;
            rowLayoutColumnInfo33.SpanY = 2;
            rowLayoutColumnInfo34.OriginX = 12;
            rowLayoutColumnInfo34.OriginY = 0;
            rowLayoutColumnInfo34.ParentGroupIndex = 0;
            rowLayoutColumnInfo34.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo34.SpanX = 2;
            rowLayoutColumnInfo34.SpanY = 2;
            rowLayoutColumnInfo35.OriginX = 14;
            rowLayoutColumnInfo35.OriginY = 0;
            rowLayoutColumnInfo35.ParentGroupIndex = 0;
            rowLayoutColumnInfo35.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo35.SpanX = 2;
            rowLayoutColumnInfo35.SpanY = 2;
            rowLayoutColumnInfo36.OriginX = 16;
            rowLayoutColumnInfo36.OriginY = 0;
            rowLayoutColumnInfo36.ParentGroupIndex = 0;
            rowLayoutColumnInfo36.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo36.SpanX = 2;
            rowLayoutColumnInfo36.SpanY = 2;
            rowLayoutColumnInfo37.OriginX = 18;
            rowLayoutColumnInfo37.OriginY = 0;
            rowLayoutColumnInfo37.ParentGroupIndex = 0;
            rowLayoutColumnInfo37.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo37.SpanX = 2;
            rowLayoutColumnInfo37.SpanY = 2;
            rowLayoutColumnInfo38.OriginX = 20;
            rowLayoutColumnInfo38.OriginY = 0;
            rowLayoutColumnInfo38.ParentGroupIndex = 0;
            rowLayoutColumnInfo38.ParentGroupKey = "UnitType";
            rowLayoutColumnInfo38.SpanX = 2;
            rowLayoutColumnInfo38.SpanY = 2;
            rowLayoutColumnInfo40.OriginX = 26;
            rowLayoutColumnInfo40.OriginY = 0;
            rowLayoutColumnInfo40.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo40.SpanX = 2;
            rowLayoutColumnInfo40.SpanY = 2;
            rowLayoutColumnInfo41.OriginX = 0;
            rowLayoutColumnInfo41.OriginY = 0;
            rowLayoutColumnInfo41.ParentGroupIndex = 1;
            rowLayoutColumnInfo41.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo41.SpanX = 2;
            rowLayoutColumnInfo41.SpanY = 2;
            rowLayoutColumnInfo42.OriginX = 2;
            rowLayoutColumnInfo42.OriginY = 0;
            rowLayoutColumnInfo42.ParentGroupIndex = 1;
            rowLayoutColumnInfo42.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo42.SpanX = 2;
            rowLayoutColumnInfo42.SpanY = 2;
            rowLayoutColumnInfo43.OriginX = 4;
            rowLayoutColumnInfo43.OriginY = 0;
            rowLayoutColumnInfo43.ParentGroupIndex = 1;
            rowLayoutColumnInfo43.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo43.SpanX = 2;
            rowLayoutColumnInfo43.SpanY = 2;
            rowLayoutColumnInfo44.OriginX = 6;
            rowLayoutColumnInfo44.OriginY = 0;
            rowLayoutColumnInfo44.ParentGroupIndex = 1;
            rowLayoutColumnInfo44.ParentGroupKey = "CombineModel";
            rowLayoutColumnInfo44.SpanX = 2;
            rowLayoutColumnInfo44.SpanY = 2;
            rowLayoutColumnInfo45.OriginX = 36;
            rowLayoutColumnInfo45.OriginY = 0;
            rowLayoutColumnInfo45.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo45.SpanX = 2;
            rowLayoutColumnInfo45.SpanY = 2;
            rowLayoutColumnInfo46.OriginX = 38;
            rowLayoutColumnInfo46.OriginY = 0;
            rowLayoutColumnInfo46.PreferredLabelSize = new System.Drawing.Size(0, 42);
            rowLayoutColumnInfo46.SpanX = 2;
            rowLayoutColumnInfo46.SpanY = 2;
            rowLayout2.ColumnInfos.AddRange(new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo[] {
            rowLayoutColumnInfo26,
            rowLayoutColumnInfo27,
            rowLayoutColumnInfo28,
            rowLayoutColumnInfo29,
            rowLayoutColumnInfo30,
            rowLayoutColumnInfo31,
            rowLayoutColumnInfo32,
            rowLayoutColumnInfo33,
            rowLayoutColumnInfo34,
            rowLayoutColumnInfo35,
            rowLayoutColumnInfo36,
            rowLayoutColumnInfo37,
            rowLayoutColumnInfo38,
            rowLayoutColumnInfo39,
            rowLayoutColumnInfo40,
            rowLayoutColumnInfo41,
            rowLayoutColumnInfo42,
            rowLayoutColumnInfo43,
            rowLayoutColumnInfo44,
            rowLayoutColumnInfo45,
            rowLayoutColumnInfo46,
            rowLayoutColumnInfo47,
            rowLayoutColumnInfo48,
            rowLayoutColumnInfo49,
            rowLayoutColumnInfo50});
            rowLayout2.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout;
            ultraGridBand1.RowLayouts.AddRange(new Infragistics.Win.UltraWinGrid.RowLayout[] {
            rowLayout1,
            rowLayout2});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.IndoorCapacityGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.IndoorCapacityGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.IndoorCapacityGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.IndoorCapacityGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.WithinBand;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)(((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Cut) 
            | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.IndoorCapacityGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.Horizontal;
            this.IndoorCapacityGrid.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            this.IndoorCapacityGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.IndoorCapacityGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.IndoorCapacityGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance21.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(245)))), ((int)(((byte)(245)))), ((int)(((byte)(255)))));
            this.IndoorCapacityGrid.DisplayLayout.Override.RowAlternateAppearance = appearance21;
            this.IndoorCapacityGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
            this.IndoorCapacityGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.IndoorCapacityGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.IndoorCapacityGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.EntireRow;
            this.IndoorCapacityGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Show;
            this.IndoorCapacityGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.IndoorCapacityGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.IndoorCapacityGrid.DisplayLayout.UseFixedHeaders = true;
            this.IndoorCapacityGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.IndoorCapacityGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.IndoorCapacityGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.IndoorCapacityGrid.Location = new System.Drawing.Point(0, 0);
            this.IndoorCapacityGrid.Name = "IndoorCapacityGrid";
            this.IndoorCapacityGrid.SheetKey = null;
            this.IndoorCapacityGrid.Size = new System.Drawing.Size(844, 243);
            this.IndoorCapacityGrid.TabIndex = 0;
            this.IndoorCapacityGrid.Text = "indoor";
            this.IndoorCapacityGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.IndoorCapacityGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // IndoorCapacityViewModelBindingSource
            // 
            this.IndoorCapacityViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.IndoorCapacityViewModel);
            // 
            // IndoorModelEditorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.IndoorCapacityGrid);
            this.Name = "IndoorModelEditorGridView";
            this.Size = new System.Drawing.Size(844, 243);
            ((System.ComponentModel.ISupportInitialize)(this.IndoorCapacityGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorCapacityViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        #endregion Designer に配置したコード


        /// <summary>
        /// 室内機設定情報を取得します
        /// </summary>
        /// <return>室内機設定情報</return>
        public IndoorModel IndoorModel { get; private set; }

        /// <summary>
        /// ソースアイテムを取得します
        /// </summary>
        private IndoorCapacityViewModel[] SourceItems {
            // Until SetValue runs, the data source is still the designer binding source, so this
            // gives an empty array.
            get {
                // When the data source is not an array, this returns an empty array, and any
                // indexing into it then throws.
                return (Grid.DataSource as IndoorCapacityViewModel[]) ?? new IndoorCapacityViewModel[0];
            }
        }

        /// <summary>
        /// The designer grid is the one that every handler and list operation in this class works
        /// on.
        /// </summary>
        public override BasicGrid Grid => IndoorCapacityGrid;


        /// <summary>
        /// 室内機編集グリッドビューの新しいインスタンスを初期化します 
        /// </summary>
        public IndoorModelEditorGridView(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, IndoorModel model) {

            InitializeComponent();
            this.Initialize(message, null);
            // Set after Initialize; SetValue and every handler read it, so it must be assigned
            // before any data is bound.
            this.IndoorModel = model;

            // Without a grid, no events are wired and no No header label is added.
            if (this.Grid == null) return;

            #region - Event -

            this.Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;

            this.Grid.InitializeRow += Grid_InitializeRow;

            this.Grid.KeyDown += Grid_KeyDownForRowMove;

            #endregion - Event -

            this.AddNoHeaderLabel();
        }

        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e) {

            try {

                // Both values are compared as text, so numbers and names go through the same
                // conversion.
                var newValue = e.NewValue?.ToString();
                var value = e.Cell.Value?.ToString();

                switch (e.Cell.Column.Key) {
                   
                    // Columns other than No and Name pass without any check.
                    case "No":

                        // A value that does not parse becomes 0 and is checked like any other
                        // number.
                        int.TryParse(newValue, out var newNo);
                        // The capacity type comes from the number alone, so the user range is
                        // decided by IndoorCapacity.
                        var newModel = new IndoorCapacity() { No = newNo };

                        // A number outside the indoor capacity range, or one already in use, is
                        // rejected silently by cancelling the edit. No message is shown.
                        if (newModel.CapacityType != ModelCapacityType.User ||
                            IndoorModel.Capacity.Any(x => x.No == newNo) == true) {

                            // Exceptionとすると大変なことになる．．．

                            e.Cancel = true;
                            return;
                        }
                        break;
                    // The duplicate check runs over every capacity, including the row being edited
                    // and the hidden capacity-model entries.
                    case "Name":

                        // Names are only checked when not empty, so several rows may share an
                        // empty name.
                        if (newValue.IsNotEmpty(false) &&
                            IndoorModel.Capacity.Any(x => x.Name.IsKeyword(newValue))) {

                            e.Cancel = true;
                            // Cancel is set before the throw, so the edit is rejected even though
                            // the exception is only shown.
                            throw new ApplicationException(this.GetMessage(MessageID.NameIsDuplicated));
                        }

                        break;
                   
                }
              

            } catch (ApplicationException ex) {
                // An ApplicationException is shown as a user message, while any other exception
                // goes to the general error display.
                this.ShowApplicationException(ex);
            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e) {

            try {

                // UnitTypeをクリックしたら選択行の他のUnitTypeチェック項目を無効化する
                if (e.Cell.Column.Key.IsKeyStart("UnitType_")) {
                    // Grid rows map to SourceItems by Row.Index, so the data source has to stay
                    // one array in row order.
                    var vm = this.SourceItems[e.Cell.Row.Index];
                    // The unit types are read from the row's capacity, not from the cell values.
                    ChangeUnitTypeEnabled(e.Cell.Row, vm.GetCapacity().UnitType);
                }

            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e) {

            try {

                var vm = this.SourceItems[e.Row.Index];

                // A row whose view model is not editable is disabled as a whole and cannot be
                // activated.
                e.Row.SetEnabled(vm.IsEditable);

                // Rows that are not editable keep their unit-type cells as SetEnabled left them.
                if (e.Row.IsAllowEdit()) {
                    ChangeUnitTypeEnabled(e.Row, vm.GetCapacity().UnitType);
                }

            } catch (Exception ex) {
                this.ShowException(ex);
            }

        }

        /// <summary>
        /// 値を設定します()
        /// </summary>
        public override void SetValue() {


            try {

                // Painting stays suspended until the finally block, so EndUpdate runs even if
                // building the array throws.
                this.Grid.BeginUpdate();

                // Capacity-model entries stay in IndoorModel.Capacity but are never shown or
                // edited here.
                this.Grid.DataSource =
                    (from c in
                         (from c in this.IndoorModel.Capacity
                          where c.IsCapacityModel == false
                          select c)
                     select new IndoorCapacityViewModel(c)).ToArray();



            } finally {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 追加処理を行います
        /// </summary>
        public override void Add()
        {
            try
            {
                this.Grid.BeginUpdate();

                var capacity = new IndoorCapacity()
                {
                    No = this.IndoorModel.GetFreeCapacityNo(ModelCapacityType.User)
                };
                // The entry goes into the model first, then the grid gets a new array holding its
                // view model.
                this.IndoorModel.Capacity.Add(capacity);

                // A new array is assigned each time so that the grid rebinds and shows the added
                // row.
                this.Grid.DataSource = this.SourceItems.Concat(
                    new[] { new IndoorCapacityViewModel(capacity) }).ToArray();

                // After the rebind the added row is last, so it becomes the active row.
                var lastIndex = this.Grid.Rows.LastOrDefault()?.Index ?? 0;
                this.Grid.ActiveRow = this.Grid.Rows[lastIndex];
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 削除処理を行います
        /// </summary>
        public override void Remove()
        {

            try
            {
                this.Grid.BeginUpdate();

                // Captured before the data source is replaced, because the selected rows are
                // mapped by Row.Index into this old array.
                var allItems = this.SourceItems;

                // The row above the first selected one becomes active after removal. For example,
                // if the first selected visible index is 3, row 2 becomes active. With nothing
                // selected the default of 1 makes row 0 active.
                var index = this.Grid.GetSelectedRows(true).FirstOrDefault()?.VisibleIndex ?? 1;
                var removeItems = (from r in this.Grid.GetSelectedRows(false)
                                   select allItems[r.Index]).ToArray();
                removeItems.Iterate(c =>
                {
                    // Each selected entry leaves IndoorModel.Capacity as well as the grid.
                    this.IndoorModel.Capacity.Remove(c.GetCapacity());
                });

                // Rows are dropped by No, which relies on numbers being unique as the No check
                // enforces.
                this.Grid.DataSource = (from s in allItems
                                        where removeItems.Any(r => r.No == s.No) == false
                                        select s).ToArray();

                // For example, with three rows and the last one selected (visible index 2), two
                // rows remain, and 1 < 2 makes row 1 active. A first selected visible index of 0
                // fails index > 0, so no active row is set.
                if (index > 0 && index - 1 < this.Grid.Rows.Count)
                {
                    this.Grid.ActiveRow = this.Grid.Rows[index - 1];
                }
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// コピー処理を行います
        /// </summary>
        /// <param name="count">コピー数</param>
        public override void Copy(int count)
        {
            try
            {
                this.Grid.BeginUpdate();

                // The return still passes through finally, so BeginUpdate and EndUpdate stay
                // paired.
                if (this.Grid.GetSelectedRows(false).IsEmpty() == true)
                {
                    return;
                }

                // コピー
                var lastIndex = this.Grid.Rows.LastOrDefault()?.Index ?? -1;
                // Copies come from the active row only, not from each selected row.
                var sourceItem = this.SourceItems[this.Grid.ActiveRow.Index];
                // Each private Copy call reassigns the data source, so the grid grows by one row
                // per pass. For example, with count 3 and 5 rows, rows 5, 6 and 7 are added.
                for (var i = 0; i < count; i++)
                {
                    this.Copy(sourceItem);
                }

                // The first copy becomes active. For example, with 5 rows lastIndex is 4 and row 5
                // is selected.
                this.Grid.ActiveRow = this.Grid.Rows[lastIndex + 1];
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 室内機容量のコピーを行います
        /// </summary>
        /// <param name="baseItem">室内機</param>
        private void Copy(IndoorCapacityViewModel baseItem)
        {
            var ret = baseItem.Clone();
            // Each copy gets its own free number and a name that is not yet used, so both
            // uniqueness rules still hold.
            ret.No = this.IndoorModel.GetFreeCapacityNo(ModelCapacityType.User);
            ret.Name = this.GetIncrementName(ret.Name);

            // Added to the model before the next copy, so the next GetIncrementName sees this name
            // and picks a different one.
            this.IndoorModel.Capacity.Add(ret.GetCapacity());
            // The array is rebuilt from the current SourceItems, which already holds the earlier
            // copies of the same call.
            this.Grid.DataSource = this.SourceItems.Concat(new[] { ret }).ToArray();
        }

        /// <summary>
        /// Every cell except No is enabled again first, so a flag the user clears frees the columns
        /// it had disabled. With no flag set, all unit types stay enabled.
        /// </summary>
        private void ChangeUnitTypeEnabled(UltraGridRow row, UnitTypes types)
        {

            // -> 有効を戻す
            row.Cells.OfType<UltraGridCell>()
                .Where(c => c.Column.Key.IsKeyword("No") == false)
                .Iterate(c => c.SetEnabled(true));

            // The twelve check-box column keys. A new unit-type column has to be listed here as
            // well as in the designer layout, or it is never disabled.
            var targets =
                new[] {
                    "UnitType_Mini",
                    "UnitType_SMMS",
                    "UnitType_SHRM",
                    "UnitType_DISDI",
                    "UnitType_SMMSI",
                    "UnitType_Other",
                    "UnitType_SHRMI",
                    "UnitType_SMMSE",
                    "UnitType_SHRME",
                    "UnitType_MiniSMMSE",
                    "UnitType_SMMS7",
                    "UnitType_SMMSU",
                }.AsEnumerable();

            // Unit-type exclusion rules: a row with DISDI disables every other type, a row with
            // Other disables every type but Other, and a row with any other flag disables only
            // DISDI and Other. Checking DISDI first means it wins if both DISDI and Other are set.
            if (types.HasFlag(UnitTypes.DI_SDI) == true)
            {
                // For example, with DI_SDI set, the eleven other keys remain and all of them get
                // disabled.
                targets = targets.Where(k => k.IsKeyword("UnitType_DISDI") == false);
            }
            else if (types.HasFlag(UnitTypes.Other) == true)
            {
                targets = targets.Where(k => k.IsKeyword("UnitType_Other") == false);
            }
            else if (types != UnitTypes.None)
            {
                // Here the filter keeps only the two listed keys, so only DISDI and Other get
                // disabled.
                targets = targets.Where(k => k.IsKeyword(new[] { "UnitType_DISDI", "UnitType_Other" }));
            }
            else
            {
                // -> 何もしない
                return;
            }

            // -> 無効にする
            var ts = targets.ToArray();
            // The key list is turned into an array first, so the filter runs once against a fixed
            // set for every cell.
            row.Cells.OfType<UltraGridCell>()
                .Where(c => c.Column.Key.IsKeyword(ts))?.Iterate(c => c.SetEnabled(false));

        }

        private string GetIncrementName(string name)
        {
            // Each pass increments the previous result, not the original name.
            var ret = StringUtils.IncrementString(name);
            // The name keeps being incremented until no existing entry matches it.
            while (this.IndoorModel.Capacity.Any(x => x.Name.IsKeyword(ret)))
            {
                ret = StringUtils.IncrementString(ret);
            }
            // Unique against every capacity entry at the time of the call, including the hidden
            // capacity-model ones.
            return ret;
        }
    }
}
