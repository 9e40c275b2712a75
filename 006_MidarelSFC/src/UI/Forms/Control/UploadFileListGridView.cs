/*
 * User control that lists upload files in a single-band grid whose cells can be activated but not
 * edited. Initialize must run first; it sets up the base view and the value lists for the Exists
 * and ValidatedOutput columns. UpdateValue rebuilds every row from the file-type orders and the
 * appendable extra files, then switches which columns are shown based on
 * AllowNewSettingFileFormat. SetAdditionalFiles appends rows to the current set. Each time the
 * grid initializes a row, the handler paints NotCover rows yellow.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using Infragistics.Win.UltraWinGrid;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.Entity;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// UploadFileListGridView
    /// </summary>
    public class UploadFileListGridView : AbstractGridView
    {
        /// <summary>
        /// The container owns the BindingSource created in InitializeComponent and is disposed in
        /// Dispose.
        /// </summary>
        private IContainer components;
        private BasicGrid UploadFileListGrid;
        private BindingSource FileListViewModelBindingSource;

        /// <summary>
        /// Grid shown by this view
        /// </summary>
        public override BasicGrid Grid => UploadFileListGrid;

        /// <summary>
        /// Constructor
        /// </summary>
        public UploadFileListGridView()
        {
            InitializeComponent();
            // Subscribed after InitializeComponent, because the grid does not exist before that
            // call.
            Grid.InitializeRow += Grid_InitializeRow;
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // A null item, as well as a non-NotCover one, keeps the row's current BackColor
                // through the ?. comparison.
                UploadFileListViewModel item = SourceItems.GetIndexItem(e.Row.Index, null);
                e.Row.Appearance.BackColor = item?.Exists == UploadFileListViewModel.FileListExistType.NotCover ? AdditionalFileBackColor : e.Row.Appearance.BackColor;
            }
            catch (Exception ex)
            {
                // Errors here are shown to the user, not rethrown from inside the grid's event.
                ShowException(ex);
            }
        }

        /// <summary>
        /// ‚ـ¯ي¯ي‚nگ¶
        /// </summary>
        /// <param name="message"></param>
        public void Initialize(MessageManager message)
        {
            base.Initialize(message, null);   // Base‚جژہچs

            // Both columns show the same enum and are styled as plain-text drop-down lists in
            // InitializeComponent.
            Grid.SetValueListType<UploadFileListViewModel.FileListExistType>("Exists");
            Grid.SetValueListType<UploadFileListViewModel.FileListExistType>("ValidatedOutput");

            AddNoHeaderLabel();   // â– ڈ³‚جگف’è
        }

        /// <summary>
        /// Before the first UpdateValue, DataSource is still the designer's BindingSource, so this
        /// returns an empty array, never null; IsAllExist is therefore false until rows exist and
        /// every row's ValidateFile is true.
        /// </summary>
        private new UploadFileListViewModel[] SourceItems => Grid.DataSource as UploadFileListViewModel[] ?? new UploadFileListViewModel[0];

        private Color AdditionalFileBackColor => Color.Yellow;

        /// <summary>
        /// گ§ٹE‚جگف’è‚ًچXگV‚·‚é
        /// </summary>
        /// <param name="systemDefault">SFC‚جگف’è</param>
        /// <param name="directory">Œ©گد‚و‚èƒtƒ@ƒCƒ‹‚ج‚ ‚éƒfƒBƒŒƒNƒgƒٹ</param>
        public void UpdateValue(SystemModelDefault systemDefault, string directory, IEnumerable<OrderEntity> orders, IEnumerable<FileInfo> additionals)
        {
            try
            {
                // Painting stays suspended while the rows are rebuilt, and the finally block
                // resumes it even when an exception propagates to the caller.
                Grid.BeginUpdate();

                IEnumerable<UploadFileListViewModel> items = Enumerable.Empty<UploadFileListViewModel>();
                if (systemDefault.SystemType.IsBACnet())
                {
                    // The order Name is used as a Directory.GetFiles search pattern, so a wildcard
                    // can yield several rows. For example, "*.csv" matching a.csv and b.csv gives
                    // two rows. An empty directory string skips the search entirely.
                    items = orders
                        .Where(o => o.ObjectType == ObjectTypes.File)
                        .Select(o => new
                        {
                            Order = o,
                            match = directory.IsNotEmpty() ? Directory.GetFiles(directory, o.Name) : new string[0]
                        })
                        .SelectMany(x =>
                        {
                            // There are three outcomes per order: one row per matched file; no row
                            // when nothing matched and a SubValue has the ExistOnly keyword;
                            // otherwise one row under the order's own Name.
                            if (x.match.Any())
                            {
                                return x.match.Select(f => new UploadFileListViewModel(Path.GetFileName(f), directory, false));
                            }
                            else if (x.Order.SubValue.Exists(v => v.IsKeyword("ExistOnly")))
                            {
                                return Enumerable.Empty<UploadFileListViewModel>();
                            }
                            else
                            {
                                // „گ§ٹE—p ŒŒڈؤ
                                // •K{ƒtƒ@ƒCƒ‹‚ھ‘¶چف‚³‚ê‚½پiٹù‘¶ƒtƒ@ƒCƒ‹‚ھ‚ ‚ء‚½پj‚ئ‚ح‚©‚¬‚ى‚ب‚¢
                                return new[] { new UploadFileListViewModel(x.Order.Name, directory, false) };
                            }
                        });
                }
                else
                {
                    // Outside the IsBACnet case the directory is not searched; each file order
                    // gives exactly one row, with its flag taken from HasNewSettingFile.
                    items = orders.Where(o => o.ObjectType == ObjectTypes.File).Select(o => new UploadFileListViewModel(o.Name, directory, o.HasNewSettingFile()));
                }

                // Extra files come after the order rows and are filtered by their full path
                // through IsAppendableFiles.
                items = items.Concat(additionals.Where(info => systemDefault.IsAppendableFiles(info.FullName)).Select(f => new UploadFileListViewModel(f)));

                // ToArray runs the deferred query once, including the file searches, and
                // SourceItems relies on DataSource being this array type.
                Grid.DataSource = items.ToArray();

                bool newFormat = systemDefault.AllowNewSettingFileFormat;

                // With newFormat true, FileName and Exists are hidden and BuildingName and
                // ValidatedOutput are shown; with false it is the reverse.
                Grid.GetColumn(nameof(UploadFileListViewModel.FileName)).Hidden = newFormat;
                Grid.GetColumn(nameof(UploadFileListViewModel.Exists)).Hidden = newFormat;
                Grid.GetColumn(nameof(UploadFileListViewModel.BuildingName)).Hidden = !newFormat;
                Grid.GetColumn(nameof(UploadFileListViewModel.ValidatedOutput)).Hidden = !newFormat;
            }
            finally
            {
                Grid.EndUpdate();
            }

        }

        /// <summary>
        /// گ§’è'‹N“®'”z’u—p
        /// </summary>
        /// <param name="additionals"></param>
        public void SetAdditionalFiles(IEnumerable<FileInfo> additionals)
        {
            try
            {
                Grid.BeginUpdate();

                // Existing rows are kept and the new files are appended without the
                // IsAppendableFiles filter.
                Grid.DataSource = SourceItems.Concat(additionals.Select(f => new UploadFileListViewModel(f))).ToArray();
                // The last row, normally the newest file, becomes active and selected;
                // LastOrDefault gives null if there are no rows.
                Grid.ActiveRow = Grid.Rows.LastOrDefault();
                Grid.SetSelectedActiveRow();
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// ‘خڈغ‚جگف’è‚ھ“o˜^چد‚ف‚©‚ا‚¤‚©
        /// </summary>
        public bool IsAllExist => SourceItems.Any() && SourceItems.All(s => s.ValidateFile);

        /// <summary>
        /// Releases the resources in use.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// ValidateFile is always hidden. BuildingName and ValidatedOutput start hidden until
        /// UpdateValue switches the columns, and at most one row can be selected.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("UploadFileListViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FileName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Size");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Updated");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Exists");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BuildingName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ValidatedOutput");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ValidateFile");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            this.UploadFileListGrid = new BasicGrid();
            this.FileListViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.UploadFileListGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FileListViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // UploadFileListGrid
            // 
            this.UploadFileListGrid.DataSource = this.FileListViewModelBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.UploadFileListGrid.DisplayLayout.Appearance = appearance1;
            this.UploadFileListGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Width = 175;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            appearance2.TextHAlignAsString = "Right";
            ultraGridColumn2.CellAppearance = appearance2;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 2;
            ultraGridColumn2.Width = 95;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 3;
            ultraGridColumn3.Width = 200;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            appearance3.TextHAlignAsString = "Center";
            ultraGridColumn4.CellAppearance = appearance3;
            ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 4;
            ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn4.Width = 84;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 1;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn5.Width = 175;
            ultraGridColumn6.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            appearance4.TextHAlignAsString = "Center";
            ultraGridColumn6.CellAppearance = appearance4;
            ultraGridColumn6.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn6.Width = 84;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7});
            appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridBand1.Override.CellAppearance = appearance5;
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            this.UploadFileListGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.UploadFileListGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.UploadFileListGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.UploadFileListGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.UploadFileListGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.UploadFileListGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.UploadFileListGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.UploadFileListGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.UploadFileListGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.UploadFileListGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.UploadFileListGrid.DisplayLayout.Override.AutoEditMode = Infragistics.Win.DefaultableBoolean.False;
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.UploadFileListGrid.DisplayLayout.Override.CellAppearance = appearance6;
            this.UploadFileListGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
            this.UploadFileListGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.UploadFileListGrid.DisplayLayout.Override.MaxSelectedRows = 1;
            this.UploadFileListGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Middle";
            this.UploadFileListGrid.DisplayLayout.Override.RowSelectorAppearance = appearance7;
            this.UploadFileListGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.UploadFileListGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.VisibleIndex;
            this.UploadFileListGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.UploadFileListGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.UploadFileListGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.UploadFileListGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.UploadFileListGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.UploadFileListGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.UploadFileListGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.UploadFileListGrid.DisplayLayout.UseFixedHeaders = true;
            this.UploadFileListGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.UploadFileListGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UploadFileListGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.UploadFileListGrid.Location = new System.Drawing.Point(0, 0);
            this.UploadFileListGrid.Name = "UploadFileListGrid";
            this.UploadFileListGrid.SheetKey = null;
            this.UploadFileListGrid.Size = new System.Drawing.Size(610, 245);
            this.UploadFileListGrid.TabIndex = 0;
            this.UploadFileListGrid.Text = "filelist";
            this.UploadFileListGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.UploadFileListGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // FileListViewModelBindingSource
            // 
            this.FileListViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.UploadFileListViewModel);
            // 
            // UploadFileListGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.UploadFileListGrid);
            this.Name = "UploadFileListGridView";
            this.Size = new System.Drawing.Size(610, 245);
            ((System.ComponentModel.ISupportInitialize)(this.UploadFileListGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FileListViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
