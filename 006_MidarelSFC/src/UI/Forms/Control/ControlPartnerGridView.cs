/*
 * A WinForms user control that shows the controller PC's communication partners as an editable
 * column of IP addresses in an Infragistics grid, with add and delete buttons beside it. SetValue
 * builds one view model per entity in Settings.ControlCommunicationSetting.Partners and binds that
 * array to the grid. Add and delete change both the Partners list and the bound array, renumber No
 * from 1, rebind, and raise Edited. Grid row indexes are used directly as indexes into the bound
 * array, so the array order must match the row order. Edited addresses are checked for duplicates
 * before commit, and ValidateGrid checks that every row parses as an IP address.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// コントローラPC通信先情報の一覧ビューを表すクラスです。
    /// </summary>
    public class ControlPartnerGridView : AbstractGridView
    {
        #region メンバー

        /// <summary>
        /// 一覧を取得します。
        /// </summary>
        public override BasicGrid Grid => this.ControlPartnerGrid;

        #endregion

        #region プロパティー

        /// <summary>
        /// ソース項目を取得します。
        /// </summary>
        private ControlPartnerViewModel[] SourceItems =>
            this.Grid.DataSource as ControlPartnerViewModel[] ?? new ControlPartnerViewModel[0];

        #endregion

        #region コンストラクター

        /// <summary>
        /// <see cref="ControlPartnerGridView"/> のインスタンスを初期化する
        /// コンストラクターです。
        /// </summary>
        public ControlPartnerGridView()
        {
            this.InitializeComponent();
            // Grid returns the ControlPartnerGrid created by InitializeComponent; if it is
            // missing, no handlers are wired.
            if (this.Grid == null)
                return;
            this.Grid.AfterSelectChange += this.Grid_AfterSelectChange;
            this.Grid.BeforeCellUpdate += this.Grid_BeforeCellUpdate;
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            // Committing on focus loss writes a cell edit still in progress through the update
            // events, so the bound item holds it once the user leaves the grid.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.CommitRow);
            this.ControlPartnerAddButton.Click += (_, __) => this.AddButton_Click();
            this.ControlPartnerDeleteButton.Click += (_, __) => this.DeleteButton_Click();
        }

        #endregion

        #region メソッド

        /// <summary>
        /// 一覧の<see cref="Grid"/>の SelectedChangedイベントを処理します。
        /// </summary>
        /// <param name="sender">イベント ソースです。</param>
        /// <param name="e">イベント データです。</param>
        private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            // This handler ignores its arguments, which lets SetValue call it with null to refresh
            // the delete button.
            try
            {
                // 削除ボタンを制御
                this.ControlPartnerDeleteButton.Enabled = this.HasSelectedRow;
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        /// <summary>
        /// 一覧の <see cref="Grid"/>の BeforeCellUpdateイベントを処理します。
        /// </summary>
        /// <param name="sender">イベント ソースです。</param>
        /// <param name="e">イベント データです。</param>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                // Only the IPAddress column is checked; edits to other columns pass unchanged.
                if (e.Cell.Column.Key.IsKeyword(nameof(ControlPartnerViewModel.IPAddress)))
                {
                    // IPアドレスの場合
                    var newValue = StringUtility.FixGridAddressValue(e.NewValue?.ToString() ?? string.Empty, false);
                    // The entity behind the row still holds the pre-edit address here, and the row
                    // index is the index into SourceItems.
                    var oldValue = this.SourceItems[e.Cell.Row.Index].GetSetting().IPAddress;
                    // A value that normalizes to empty skips the duplicate check, so several rows
                    // may stay blank.
                    if (newValue.IsEmpty()) return;
                    if (this.SourceItems.Any(s =>
                        !string.Equals(oldValue, s.GetSetting().IPAddress) &&
                        string.Equals(newValue, s.GetSetting().IPAddress)))
                    {
                        // 重複するIPアドレスが指定された場合
                        this.ShowMessage(MessageID.ET232_I225_E247,
                            MessageBoxIcon.Warning);
                        // Cancelling keeps the cell's previous value.
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        /// <summary>
        /// 一覧の <see cref="Grid"/>の AfterCellUpdateイベントを処理します。
        /// </summary>
        /// <param name="sender">イベント ソースです。</param>
        /// <param name="e">イベント データです。</param>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // 編集済みイベントを発火
            this.OnEdited(new EventArgs());
        }

        /// <summary>
        /// 初期化時の処理を行います。
        /// </summary>
        /// <param name="message">メッセージ管理</param>
        /// <param name="parameter">パラメーター</param>
        /// <param name="settings">設定</param>
        public override void Initialize(MessageManager message, Entity.Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// 一覧に値を設定します。
        /// </summary>
        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                // A new array replaces the designer's BindingSource; SourceItems casts the data
                // source back to this array type, so it must stay a ControlPartnerViewModel array
                // or SourceItems becomes empty.
                this.Grid.DataSource = this.Settings.ControlCommunicationSetting.Partners
                    .Select(x => new ControlPartnerViewModel(x, this.Settings)).ToArray();
                // Resets the delete button for the newly bound rows.
                this.Grid_AfterSelectChange(this, null);
            });
        }

        /// <summary>
        /// グリッドの値を検証します。
        /// </summary>
        /// <exception cref="InadequateInputGridException">
        /// IPアドレスとして不正な値が指定された場合に例外が発生します。
        /// </exception>
        public void ValidateGrid()
        {
            this.Grid.GetDataRows(false).Iterate(r =>
            {
                // Throws for the first row whose stored address does not parse; an empty address
                // also fails, so blank rows left by add are caught here. The exception carries the
                // column key and row index.
                if (!IPAddress.TryParse(this.SourceItems[r.Index].GetSetting().IPAddress, out _))
                    throw new InadequateInputGridException(MessageID.ET233_I226_E218,
                        Grid, nameof(ControlPartnerViewModel.IPAddress), r.Index);
            });
        }
        /// <summary>
        /// アドレス追加ボタンクリック処理です。
        /// </summary>
        private void AddButton_Click()
        {
            try
            {
                // Once Partners.Count reaches SystemDefault.MaxPartnerIpAddress, for example 4
                // entries with a limit of 4, adding is refused. The message names the tab page
                // text when hosted on a tab, otherwise the IP column caption.
                if (this.SystemDefault.MaxPartnerIpAddress <= this.Settings.ControlCommunicationSetting.Partners.Count)
                    throw new ApplicationException(this.GetMessage(MessageID.ET155_I154_E276,
                        this.Parent is UltraTabPageControl
                            ? this.Parent.Text
                            : this.Grid.GetColumn(nameof(ControlPartnerViewModel.IPAddress)).Header.Caption));
                this.TryBeginUpdate(() =>
                {
                    var source = new ControlPartnerEntity();
                    // The new entity goes into the settings list before its view model is appended
                    // to a copy of the bound array, so both stay in the same order.
                    this.Settings.ControlCommunicationSetting.Partners.Add(source);
                    var srcItems = this.SourceItems.Concat(new[] { new ControlPartnerViewModel(source, this.Settings) })
                        .ToArray();
                    // No is rewritten as 1..n, e.g. three rows plus the new one become 1, 2, 3, 4.
                    srcItems.Iterate((s, i) => s.No = i + 1);
                    this.Grid.SetDataSource(srcItems);
                    // 編集済みイベントを発火
                    this.OnEdited(new EventArgs());
                });
            }
            catch (ApplicationException ex) { this.ShowApplicationException(ex); }
            catch (Exception ex) { this.ShowException(ex); }
        }
        /// <summary>
        /// アドレス削除ボタンクリック処理です。
        /// </summary>
        private void DeleteButton_Click()
        {
            try
            {
                // With no selection, neither the confirmation nor the removal runs.
                if (!this.HasSelectedRow) return;
                if (this.ShowConfirmMessage(MessageID.ET104_I070_Q286,
                    MessageBoxIcon.Question) != DialogResult.OK) return;
                this.TryBeginUpdate(() =>
                {
                    // Selected rows are mapped to view models by index before anything is removed,
                    // since removal would shift the indexes.
                    var removes = this.Grid.GetSelectedRows(false)
                        .Select(r => this.SourceItems[r.Index]).ToArray();
                    // Each view model's own entity is removed from the settings list.
                    removes.Iterate(v => this.Settings.ControlCommunicationSetting.Partners.Remove(v.GetSetting()));
                    // Filtering by reference keeps the surviving view model instances rather than
                    // rebuilding them.
                    var dataItems = this.SourceItems.Where(x => !removes.Any(r => ReferenceEquals(r, x))).ToArray();
                    // Numbering closes gaps, e.g. deleting the second of 1, 2, 3 leaves 1, 2.
                    dataItems.Iterate((s, i) => s.No = i + 1);
                    this.Grid.SetDataSource(dataItems);
                    // 編集済みイベントを発火
                    this.OnEdited(new EventArgs());
                });
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        /// <summary>
        /// リソースをクリーンアップします。
        /// </summary>
        /// <param name="disposing">
        /// マネージド リソースを破棄する場合は true。
        /// それ以外の場合は false。
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // components owns the designer's BindingSource, so disposing it releases that too.
            if (disposing && this.components != null)
                this.components.Dispose();

            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// このメソッドの内容をコード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlPartnerEntity", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn NoColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.UltraWinGrid.UltraGridColumn PCIPAddressColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IPAddress");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ControlPartnerGrid = new BasicGrid();
            this.ControlPartnerEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ControlPartnerRightPanel = new System.Windows.Forms.Panel();
            this.ControlPartnerDeleteButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.ControlPartnerAddButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.ControlPartnerGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlPartnerEntityBindingSource)).BeginInit();
            this.ControlPartnerRightPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ControlPartnerGrid
            // 
            this.ControlPartnerGrid.DataSource = this.ControlPartnerEntityBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ControlPartnerGrid.DisplayLayout.Appearance = appearance1;
            NoColumn.Header.Editor = null;
            NoColumn.Header.VisiblePosition = 0;
            NoColumn.Hidden = true;
            PCIPAddressColumn.Header.Editor = null;
            PCIPAddressColumn.Header.VisiblePosition = 1;
            PCIPAddressColumn.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            PCIPAddressColumn.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            PCIPAddressColumn.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            PCIPAddressColumn.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            PCIPAddressColumn.MinWidth = 100;
            PCIPAddressColumn.NullText = "_._._._";
            PCIPAddressColumn.PromptChar = ' ';
            PCIPAddressColumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            PCIPAddressColumn.Width = 150;

            ultraGridBand2.Columns.AddRange(new object[] { NoColumn, PCIPAddressColumn });
            ultraGridBand2.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand2.Override.CellDisplayStyle = CellDisplayStyle.FormattedText;
            ultraGridBand2.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance2.TextHAlignAsString = "Center";
            appearance2.TextVAlignAsString = "Middle";
            ultraGridBand2.Override.RowSelectorAppearance = appearance2;
            ultraGridBand2.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand2.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            ultraGridBand2.Override.RowSelectorWidth = 30;
            this.ControlPartnerGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.ControlPartnerGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ControlPartnerGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ControlPartnerGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance3.AlphaLevel = ((short)(240));
            appearance3.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlPartnerGrid.DisplayLayout.Override.ActiveCellAppearance = appearance3;
            this.ControlPartnerGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ControlPartnerGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ControlPartnerGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ControlPartnerGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ControlPartnerGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance4.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlPartnerGrid.DisplayLayout.Override.CellAppearance = appearance4;
            this.ControlPartnerGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ControlPartnerGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ControlPartnerGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ControlPartnerGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ControlPartnerGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ControlPartnerGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ControlPartnerGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Show;
            this.ControlPartnerGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlPartnerGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlPartnerGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlPartnerGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ControlPartnerGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ControlPartnerGrid.DisplayLayout.UseFixedHeaders = true;
            this.ControlPartnerGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ControlPartnerGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ControlPartnerGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ControlPartnerGrid.Location = new System.Drawing.Point(0, 0);
            this.ControlPartnerGrid.Name = "ControlPartnerGrid";
            this.ControlPartnerGrid.SheetKey = null;
            this.ControlPartnerGrid.Size = new System.Drawing.Size(570, 245);
            this.ControlPartnerGrid.TabIndex = 0;
            this.ControlPartnerGrid.Text = "c_partner";
            this.ControlPartnerGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.ControlPartnerGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ControlPartnerEntityBindingSource
            // 
            this.ControlPartnerEntityBindingSource.DataSource = typeof(Midarel.Entity.ControlPartnerEntity);
            // 
            // ControlPartnerRightPanel
            // 
            this.ControlPartnerRightPanel.Controls.Add(this.ControlPartnerDeleteButton);
            this.ControlPartnerRightPanel.Controls.Add(this.ControlPartnerAddButton);
            this.ControlPartnerRightPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.ControlPartnerRightPanel.Location = new System.Drawing.Point(570, 0);
            this.ControlPartnerRightPanel.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
            this.ControlPartnerRightPanel.Name = "ControlPartnerRightPanel";
            this.ControlPartnerRightPanel.Size = new System.Drawing.Size(80, 245);
            this.ControlPartnerRightPanel.TabIndex = 2;
            // 
            // ControlPartnerDeleteButton
            // 
            this.ControlPartnerDeleteButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlPartnerDeleteButton.Location = new System.Drawing.Point(5, 37);
            this.ControlPartnerDeleteButton.Name = "ControlPartnerDeleteButton";
            this.ControlPartnerDeleteButton.Size = new System.Drawing.Size(75, 23);
            this.ControlPartnerDeleteButton.TabIndex = 4;
            this.ControlPartnerDeleteButton.Text = "delete";
            this.ControlPartnerDeleteButton.UseVisualStyleBackColor = true;
            // 
            // ControlPartnerAddButton
            // 
            this.ControlPartnerAddButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlPartnerAddButton.Location = new System.Drawing.Point(5, 0);
            this.ControlPartnerAddButton.Name = "ControlPartnerAddButton";
            this.ControlPartnerAddButton.Size = new System.Drawing.Size(75, 23);
            this.ControlPartnerAddButton.TabIndex = 3;
            this.ControlPartnerAddButton.Text = "add";
            this.ControlPartnerAddButton.UseVisualStyleBackColor = true;
            // 
            // ControlPartnerGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ControlPartnerGrid);
            this.Controls.Add(this.ControlPartnerRightPanel);
            this.Name = "ControlPartnerGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ControlPartnerGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlPartnerEntityBindingSource)).EndInit();
            this.ControlPartnerRightPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// 必須コンポーネント デザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// IPアドレスの一覧です。
        /// </summary>
        private BasicGrid ControlPartnerGrid;
        /// <summary>
        /// この一覧に表示されているデータを保存できる情報ソースです。
        /// </summary>
        private System.Windows.Forms.BindingSource ControlPartnerEntityBindingSource;
        /// <summary>
        /// IPアドレスの一覧の右側の領域です。
        /// </summary>
        internal System.Windows.Forms.Panel ControlPartnerRightPanel;
        /// <summary>
        /// 削除ボタンです。
        /// </summary>
        internal BasicButton ControlPartnerDeleteButton;
        /// <summary>
        /// 追加ボタンです。
        /// </summary>
        internal BasicButton ControlPartnerAddButton;

        #endregion
    }
}
