/*
 * Edits the numbered names of one category, picked in a combo box, in a grid bound to the
 * collection that Settings returns for that category. Add, insert, copy, remove and move change
 * that settings collection (TargetSource) first, then rebind the grid through UpdateDataSource,
 * which also refreshes the tenant drop-down and usually raises ZoneNameChanged. New numbers come
 * from GetNumberingNo, which searches forward from the category's stored last-used number, wraps
 * around, and writes the chosen number back to OptionSetting. Removing rows and renumbering also
 * rewrite the number references held in other parts of Settings. Initialize must run before the
 * combo box can drive SetValue, because the selection handler is attached there.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.Globalization;
using Localizer = VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Properties;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
using ApplicationException = System.ApplicationException;
namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// A grid view for one category of zone names, with the category combo box docked above the
    /// grid; the names live in Settings and are not copied.
    /// </summary>
    public class ZoneNameGridView : AbstractGridView
    {
        private System.ComponentModel.IContainer components;
        private BasicGrid ZoneNameSettingGrid;
        private System.Windows.Forms.BindingSource ZoneNameEntityBindingSource;
        internal System.Windows.Forms.FlowLayoutPanel ZoneNameFlowLayoutPanel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicComboBox ZoneNameComboBox;

        public ZoneNameItems Type
        {
            // SelectedValue is read as a nullable enum, so having no selection gives the enum
            // default; the setter writes the plain int because the combo's item values are
            // numeric.
            get => (ZoneNameItems?)ZoneNameComboBox.SelectedValue ?? default;
            set => ZoneNameComboBox.SelectedValue = (int)value;
        }
        public string ZoneNameText => ZoneNameComboBox.Text;

        public event EventHandler ZoneNameChanged;
        public event DataChangedHandler<ZoneNameItems> RefreshNumberingChanged;

        public override BasicGrid Grid => ZoneNameSettingGrid;

        public ZoneNameGridView()
        {
            InitializeComponent();
            // Handlers are attached only when the designer has created the grid.
            if (Grid is null)
            {
                return;
            }

            Grid.AfterSelectChange += Grid_AfterSelectChange;
            Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            Grid.BeforeExitEditMode += Grid_BeforeExitEditMode;
            Grid.AfterExitEditMode += Grid_AfterExitEditMode;
            // Leaving the grid ends any open edit, so a typed value goes through BeforeCellUpdate
            // and AfterExitEditMode instead of staying pending in the cell.
            Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        private void OnZoneNameChanged()
        {
            ZoneNameChanged?.Invoke(this, new EventArgs());
        }

        private void OnRefreshNumberingChanged(DataChangedEventArgs<ZoneNameItems> e)
        {
            RefreshNumberingChanged?.Invoke(this, e);
        }

        private void ZoneNameComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                SetValue();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            try
            {
                IEnumerable<UltraGridRow> selectedRows = Grid.GetSelectedRows();

                bool hasSelection = selectedRows.Any();
                // A single selection means exactly one row and that row allows editing; a
                // selection that has any non-editable row falls through to GridSelectionCell.
                bool isSingleSelection = hasSelection && !selectedRows.Skip(1).Any() && selectedRows.All(r => r.IsAllowEdit());
                bool isMultipleSelection = selectedRows.Skip(1).Any() && selectedRows.All(r => r.IsAllowEdit());

                // Rows are compared by visible position, so first and last mean the top and bottom
                // rows as displayed.
                int LastRowIndex = Grid.GetDataRows().Max(r => r.VisibleIndex);
                bool isFirstRowSelected = selectedRows.Any(r => r.VisibleIndex == 0);
                bool isLastRowSelected = selectedRows.Any(r => r.VisibleIndex == LastRowIndex);

                // The most specific case wins. For example, selecting rows 0 and 1 of four
                // editable rows gives GridSelectionFirstRows, and one row selected in a one-row
                // grid gives GridSelectionOnlyRow.
                EnabledOperationType operationType =
                    isMultipleSelection && isFirstRowSelected && isLastRowSelected ? EnabledOperationType.GridSelectionAllRows :
                    isMultipleSelection && isFirstRowSelected ? EnabledOperationType.GridSelectionFirstRows :
                    isMultipleSelection && isLastRowSelected ? EnabledOperationType.GridSelectionLastRows :
                    isMultipleSelection ? EnabledOperationType.GridSelectionRows :
                    isSingleSelection && isFirstRowSelected && isLastRowSelected ? EnabledOperationType.GridSelectionOnlyRow :
                    isSingleSelection && isFirstRowSelected ? EnabledOperationType.GridSelectionFirstRow :
                    isSingleSelection && isLastRowSelected ? EnabledOperationType.GridSelectionLastRow :
                    isSingleSelection ? EnabledOperationType.GridSelectionRow :
                    EnabledOperationType.GridSelectionCell;

                OnGridOperation(new GridOperationEventArgs(operationType));
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                // 名称チェック
                if (e.Cell.Column.Key.IsKeyword("Name"))
                {
                    // 未入力の場合
                    if (string.IsNullOrEmpty(e.NewValue?.ToString()))
                    {
                        return;
                    }
                    else if (string.IsNullOrWhiteSpace(e.NewValue?.ToString()))
                    {
                        // 空白入力の場合
                        ShowMessage(MessageID.InputBlank, MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
                        e.Cancel = true;
                        return;
                    }
                    else
                    {
                        // Where duplicates are allowed, any non-blank name is accepted without
                        // comparing.
                        if (AllowDuplicateName)
                        {
                            return;
                        }

                        // The new text is cut to the column's byte limit before comparing, so the
                        // check uses the shortened name.
                        string newName = e.NewValue.ToString()
                            .AdjustMaxByte(e.Cell.Column.MaxLength);

                        ZoneNameEntity sourceData = SourceItems[e.Cell.Row.Index];
                        // Each data row is paired with its item, and the row being edited is
                        // skipped, so keeping a row's own current name is never reported as a
                        // duplicate.
                        if (Grid.GetDataRows().Select(r => new { Row = r, Data = SourceItems[r.Index] })
                            .Any(x => !x.Row.Equals(e.Cell.Row) && x.Data.Name.IsKeyword(newName)))
                        {
                            ShowMessage(MessageID.DuplicationName, MessageBoxIcon.Warning);
                            e.Cancel = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                // The change notice is raised inside BeginUpdate. The finally block always ends
                // the update and raises Edited, even when a listener throws.
                Grid.BeginUpdate();
                OnZoneNameChanged();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                OnEdited(new EventArgs());
            }
        }

        private void Grid_AfterExitEditMode(object sender, EventArgs e)
        {
            try
            {
                var activeCell = Grid.ActiveCell;
                // Only plain edit-style cells have their text length corrected; drop-down cells
                // and the case with no active cell are left alone.
                if (activeCell is null || activeCell.StyleResolved != Infragistics.Win.UltraWinGrid.ColumnStyle.Edit)
                {
                    return;
                }

                Grid.CorrectTextLength();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        public override void Initialize(MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
        {
            // The base call runs first because the drop-down setup below reads Settings.
            base.Initialize(message, parameter, settings);

            InitializeDropDownList();
            // The handler is attached after the drop-downs are prepared, so selection changes made
            // before this point do not trigger SetValue.
            ZoneNameComboBox.SelectedIndexChanged += ZoneNameComboBox_SelectedIndexChanged;
        }

        public override void SetValue()
        {
            // The order matters: the Name limit depends on Type, the rebind must happen before
            // columns are hidden, and with nothing selected only cell operations are reported as
            // available.
            TryBeginUpdate(() =>
            {
                SetInputLimitValue();
                UpdateDataSource();
                SetHiddenColumns();
                OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));
            });
        }

        public override void Add()
        {
            // Throws before anything changes when the category is already full.
            ValidateMaxUnit();
            TryBeginUpdate(() =>
            {
                // The new entity gets the next free number, is appended to the end, and its Name
                // cell is focused.
                var add = new ZoneNameEntity() { No = GetNumberingNo() };
                SourceItems.Add(add);
                UpdateDataSource();
                SetActiveSettingRow(add);
            });
        }

        public override void Copy(int count = 1)
        {
            if (!HasSelectedRow)
            {
                return;
            }

            ValidateCopy();
            // Counts every copy of every selected row against the limit. For example, with a
            // maximum of 10, 7 existing items and 2 rows copied twice each, 7 + 4 = 11 is more
            // than 10, so nothing is copied.
            if (MaxUnitCount < TargetSource.Count + Grid.GetSelectedRows().Count() * count)
            {
                throw new ApplicationException(GetMessage(MessageID.OverMaxUnitLevel, ZoneNameText));
            }
            TryBeginUpdate(() =>
            {
                Grid.GetSelectedRows(true).Iterate(r =>
                {
                    var baseItem = SourceItems[r.Index];
                    for (int c = 0; c < count; c++)
                    {
                        // Each call makes one copy from the same base item; GetFreeIncrementName
                        // skips names already in the list, so repeated copies still get different
                        // names.
                        Copy(baseItem);
                    }
                });
                UpdateDataSource();
                SetActiveSettingRow(null);
            });
        }

        public override void MultiCopy(int count)
        {
            if (!HasSelectedRow)
            {
                return;
            }

            TryBeginUpdate(() =>
            {
                // Copies only the active row's item, not the other selected rows.
                var baseItem = SourceItems[Grid.ActiveRow.Index];
                string srcName = baseItem.Name;
                bool exceed = false;
                // Works out ahead of time how many incremented names fit in the Name byte limit.
                // If the i-th name is too long, count becomes i − 1. For example, asking for 5
                // copies when the third name is too long gives 2 copies. An empty name skips this
                // check.
                if (baseItem.Name.IsNotEmpty(false))
                {
                    for (int i = 1; i <= count; i++)
                    {
                        srcName = GetFreeIncrementName(srcName);
                        if (srcName.ByteLength() > Grid.GetColumn("Name").MaxLength)
                        {
                            exceed = true;
                            count = i - 1;
                            break;
                        }
                    }
                }

                // The exception is raised only after the list is rebound, so the copies that fit
                // are kept and the message reports that the rest were left out.
                Copy(baseItem, count);
                UpdateDataSource();
                SetActiveSettingRow(null);

                if (exceed)
                {
                    throw new ApplicationException(GetMessage(MessageID.AutoNumberingLimit));
                }
            });
        }

        public override void Insert()
        {
            ValidateMaxUnit();
            TryBeginUpdate(() =>
            {
                var row = Grid.GetSelectedRows().FirstOrDefault();
                if (row is null)
                {
                    return;
                }
                // The new item goes into TargetSource at the position of the selected row's item,
                // which places it just above that row; the new row is then fully selected.
                var baseItem = SourceItems[row.Index];
                var insert = new ZoneNameEntity() { No = GetNumberingNo() };
                int index = TargetSource.IndexOf(baseItem);
                TargetSource.Insert(index, insert);
                UpdateDataSource();
                SetActiveSettingRow(insert, true);
            });
        }

        public override void Remove()
        {
            if (!HasSelectedRow)
            {
                return;
            }

            // Anything other than OK leaves the list unchanged.
            if (ShowConfirmMessage(MessageID.ConfirmDeleteRow, MessageBoxIcon.Question) != DialogResult.OK)
            {
                return;
            }

            TryBeginUpdate(() =>
            {
                // Each row's index and item are captured before removal, because the grid indices
                // shift once items are removed.
                var removes = Grid.GetSelectedRows()
                    .Select(r => new { r.Index, Data = SourceItems[r.Index] })
                    .ToArray();

                removes.Iterate(x => TargetSource.Remove(x.Data));
                // References to the removed numbers are reset to 0. For the monthly report
                // category these are the tenant names' links; for other categories they are the
                // indoor and digital IO equipment settings for this Type.
                if (Type.IsMonthlyReport())
                {
                    Settings.ZoneNameSetting.TenantNames.Where(s => removes.Any(r => r.Data.No == s.MonthlyReportTenantNo))
                    .Iterate(s => s.MonthlyReportTenantNo = 0);
                }
                else
                {
                    Settings.GetIndoors().Where(s => removes.Any(r => r.Data.No == s.GetZoneNameNo(Type)))
                    .Iterate(s => s.SetZoneNameNo(Type, 0));
                    Settings.DigitalIOEquipmentSettings.Where(s => removes.Any(r => r.Data.No == s.GetZoneNameNo(Type)))
                        .Iterate(s => s.SetZoneNameNo(Type, 0));
                }
                UpdateDataSource();

                // Rows that now sit at the removed indices are selected, so the selection moves to
                // the rows that slid into place.
                Grid.GetDataRows()
                    .Where(r => removes.Any(x => x.Index == r.Index))
                    .Iterate(r =>
                    {
                        r.Selected = true;
                        Grid.ActiveRow = r;
                    });

                // With no visible rows left, only cell operations are reported as available.
                if (!HasVisibleRow)
                {
                    OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));
                }
            });
        }

        public override void Up()
        {
            if (!HasSelectedRow)
            {
                return;
            }

            TryBeginUpdate(() =>
            {
                var items = Grid.GetSelectedRows(true)
                    .Select(r => new { r.Index, Data = SourceItems[r.Index] })
                    .ToArray();
                // The selected block is moved as one group and placed just above its topmost row.
                // For example, with rows 2 and 3 selected, they are removed and inserted at 1, so
                // they end up at rows 1 and 2.
                int focusIndex = items.Min(x => x.Index);

                items.Iterate(x => TargetSource.Remove(x.Data));
                TargetSource.InsertRange(focusIndex - 1, items.Select(x => x.Data));
                // Moving rows changes neither names nor numbers, so ZoneNameChanged is not raised.
                UpdateDataSource(raiseEvent: false);

                // Rows are selected again by item reference, because their indices changed.
                Grid.GetDataRows()
                    .Where(r => items.Any(i => ReferenceEquals(SourceItems[r.Index], i.Data)))
                    .Iterate(r =>
                    {
                        r.Selected = true;
                        Grid.ActiveRow = r;
                    });
            });
        }

        public override void Down()
        {
            if (!HasSelectedRow)
            {
                return;
            }

            TryBeginUpdate(() =>
            {
                var items = Grid.GetSelectedRows(true)
                    .Select(r => new { r.Index, Data = SourceItems[r.Index] })
                    .ToArray();
                // After the block is removed, inserting it at its lowest index plus one moves it
                // down by one. For example, rows 2 and 3 of five become rows 3 and 4.
                int focusIndex = items.Min(x => x.Index);

                items.Iterate(x => TargetSource.Remove(x.Data));
                TargetSource.InsertRange(focusIndex + 1, items.Select(x => x.Data));
                UpdateDataSource(raiseEvent: false);

                Grid.GetDataRows()
                    .Where(r => items.Any(i => ReferenceEquals(SourceItems[r.Index], i.Data)))
                    .Iterate(r =>
                    {
                        r.Selected = true;
                        Grid.ActiveRow = r;
                    });
            });
        }

        /// <summary>
        /// Renumbers the items 1..n in their current order and records each old-to-new number. For
        /// example, numbers 5, 2, 9 become 1, 2, 3 with the map {5→1, 2→2, 9→3}.
        /// </summary>
        public void RefreshNumberingNo()
        {
            if (ShowConfirmMessage(MessageID.ConfirmOrderAndNumberChanged, MessageBoxIcon.Information) != DialogResult.OK)
            {
                return;
            }

            Dictionary<int, int> changeNumbers = new();
            TargetSource.Iterate((s, i) =>
            {
                changeNumbers.Add(s.No, i + 1);
                s.No = i + 1;
            });
            int last = TargetSource.Max(s => s.No);

            // The category's last-used counter is set to n, so the next new number starts after
            // the renumbered block.
            if (Type.IsFloor())
            {
                Settings.OptionSetting.LastFloorNameNo = last;
            }
            if (Type.IsMonthlyReport())
            {
                Settings.OptionSetting.LastMonthlyReportTenantNameNo = last;
            }
            if (Type.IsTenant())
            {
                Settings.OptionSetting.LastTenantNameNo = last;
            }
            if (Type.IsArea())
            {
                Settings.OptionSetting.LastAreaNameNo = last;
            }

            Grid.DataBind();
            // Listeners receive the old-to-new map so they can remap the numbers they hold. For
            // the monthly report category, the tenant names' links are remapped here.
            OnRefreshNumberingChanged(new DataChangedEventArgs<ZoneNameItems>(Type, Type, changeNumbers));
            if (Type.IsMonthlyReport())
            {
                Settings.ZoneNameSetting.TenantNames.Where(t => changeNumbers.ContainsKey(t.MonthlyReportTenantNo))
                    .Iterate(t => t.MonthlyReportTenantNo = changeNumbers[t.MonthlyReportTenantNo]);
            }
        }

        /// <summary>
        /// True only when monthly report tenants exist and no tenant names have been created yet.
        /// </summary>
        public bool CanSetAutoTenant =>
            Settings.ZoneNameSetting.MonthlyReportTenants.Any() && Settings.ZoneNameSetting.TenantNames.IsEmpty();

        public void SetAutoTenantName()
        {
            if (!CanSetAutoTenant)
            {
                return;
            }

            if (ShowConfirmMessage(MessageID.InfoOfCreateTenant, MessageBoxIcon.Question) != DialogResult.OK)
            {
                return;
            }

            // Every name is checked before any is added, so one name over the limit leaves the
            // tenant list untouched.
            Settings.ZoneNameSetting.MonthlyReportTenants.Iterate(s =>
            {
                if (s.Name.ByteLength() > Grid.GetColumn("Name").MaxLength)
                {
                    throw new ApplicationException(GetMessage(MessageID.AutoNumberingLimit));
                }
            });
            Settings.ZoneNameSetting.MonthlyReportTenants.Iterate(s =>
            {
                // Each monthly report tenant becomes a tenant name with the same number and a link
                // to itself.
                var item = new ZoneNameEntity
                {
                    No = s.No,
                    Name = s.Name,
                    MonthlyReportTenantNo = s.No
                };
                Settings.ZoneNameSetting.TenantNames.Add(item);
            });

            // The tenant counter is set to the highest number copied, so later new tenants are
            // numbered after these.
            Settings.OptionSetting.LastTenantNameNo = Settings.ZoneNameSetting.MonthlyReportTenants.Max(s => s.No);
            UpdateDataSource();
        }

        public void ValidateBeforeMultiCopy()
        {
            ValidateCopy();
        }

        public void UpdateZoneNameComboBox()
        {
            (ZoneNameComboBox.DataSource as List<Localizer.ResourceItem>)
                .Select(x => new { Item = (ZoneNameItems)x.Value, Data = x })
                .Where(x => !x.Item.IsMonthlyReport())
                .Iterate(x =>
                {
                    // Items other than the monthly report item are captioned with level names. A
                    // floor item reads the level at its own enum value; any other item reads the
                    // level at its value minus one.
                    int index = (int)x.Item - (x.Item.IsFloor() ? 0 : 1);
                    x.Data.Content = Settings.LevelSetting.Levels[index].Name;
                });

            try
            {
                ZoneNameComboBox.BeginUpdate();
                // Clearing DisplayMember and then setting it again makes the combo box read the
                // new captions.
                ZoneNameComboBox.DisplayMember = string.Empty;
                ZoneNameComboBox.DisplayMember = "Content";
            }
            finally
            {
                ZoneNameComboBox.EndUpdate();
            }
        }

        private void InitializeDropDownList()
        {
            Grid.SetAllValueListHeight();
            Grid.SetValueListType<TallyClassifications>("TallyClassification");
            // When IsSDCI is true, the category cannot be changed by the user.
            ZoneNameComboBox.Enabled = !Settings.IsSDCI();
        }

        private void SetInputLimitValue()
        {
            // Sets the Name length limit for the current category, passing the enum's number as
            // text.
            SetInputMaxLength("Name", null, $"{(int)Type}");
        }

        private void UpdateDataSource(bool raiseEvent = true)
        {
            TryBeginUpdate(() =>
            {
                // Rebinding and refreshing the tenant list happen together inside one update
                // block.
                Grid.SetDataSource(TargetSource);
                UpdateMonthlyReportTenantItem();
            });

            if (raiseEvent)
            {
                OnZoneNameChanged();
            }
        }

        private void SetActiveSettingRow(ZoneNameEntity zoneItem = null, bool rowSelected = false)
        {
            // With no item given, the last row is focused; otherwise the row holding that same
            // instance is focused. If no row is found, nothing changes.
            var focusRow = zoneItem is null ?
                Grid.GetDataRows().LastOrDefault() :
                Grid.GetDataRows().FirstOrDefault(r => ReferenceEquals(zoneItem, SourceItems[r.Index]));

            if (focusRow is null)
            {
                return;
            }

            Grid.ActiveCell = focusRow.Cells["Name"];
            if (Grid.ActiveCell != null)
            {
                Grid.ActiveCell.Selected = true;
            }

            if (rowSelected)
            {
                focusRow.Selected = true;
            }
        }

        private void SetHiddenColumns()
        {
            TryBeginUpdate(() =>
            {
                // No and Name are always shown; TallyClassification is shown only for the monthly
                // report category and MonthlyReportTenantNo only for tenants. Every other column
                // is hidden.
                string[] visibles = new[] { "No", "Name" }
                    .ConcatOrSelf(Type.IsMonthlyReport(), "TallyClassification")
                    .ConcatOrSelf(Type.IsTenant(), "MonthlyReportTenantNo")
                    .ToArray();

                Grid.GetColumns().Iterate(c => c.Hidden = !c.Key.IsKeyword(visibles));
            });
        }

        private void UpdateMonthlyReportTenantItem()
        {
            // The tenant link column exists only for the tenant category.
            if (!Type.IsTenant())
            {
                return;
            }

            var items = Settings.ZoneNameSetting.MonthlyReportTenants
                .Where(s => s.ListDisplayValidity == ListDisplays.Display)
                .Select(x => new Infragistics.Win.ValueListItem(x.No, x.Name))
                .ToArray();

            var valueList = Grid.GetColumn("MonthlyReportTenantNo").ValueList as Infragistics.Win.ValueList;
            if (valueList is null)
            {
                return;
            }
            // The first value-list entry is kept as the no-tenant choice, and the rest is replaced
            // with the monthly tenants marked for display.
            var noTenant = valueList.ValueListItems[0];
            valueList.ValueListItems.Clear();
            valueList.ValueListItems.Add(noTenant);
            valueList.ValueListItems.AddRange(items);
        }

        private int GetNumberingNo()
        {
            var items = Settings.GetZoneNames(Type);
            // Each category has its own last-used counter; a Type that is not monthly report,
            // tenant or area uses the floor counter.
            int last = Type.IsMonthlyReport() ? Settings.OptionSetting.LastMonthlyReportTenantNameNo :
                Type.IsTenant() ? Settings.OptionSetting.LastTenantNameNo :
                Type.IsArea() ? Settings.OptionSetting.LastAreaNameNo :
                Settings.OptionSetting.LastFloorNameNo;

            var usedNos = items.Where(s => s.No != 0).ToArray();
            int max = MaxUnitCount;
            // Once the counter reaches the maximum, the search starts again from 1.
            if (last >= max)
            {
                last = 0;
            }

            // Searches from last + 1 up to the maximum, then from 1 up to last, and takes the
            // first unused number. For example, with a maximum of 10, last = 8 and numbers {9, 1,
            // 2} in use, the order is 9, 10, 1, … and the result is 10. If every number is used,
            // the result is 0.
            int newNo = Enumerable.Range(last + 1, max - last)
                .Concat(Enumerable.Range(1, last))
                .FirstOrDefault(i => !usedNos.Any(u => u.No == i));

            // The counter is updated only when a free number was found.
            if (newNo > 0)
            {
                if (Type.IsFloor())
                {
                    Settings.OptionSetting.LastFloorNameNo = newNo;
                }
                if (Type.IsMonthlyReport())
                {
                    Settings.OptionSetting.LastMonthlyReportTenantNameNo = newNo;
                }
                if (Type.IsTenant())
                {
                    Settings.OptionSetting.LastTenantNameNo = newNo;
                }
                if (Type.IsArea())
                {
                    Settings.OptionSetting.LastAreaNameNo = newNo;
                }
            }

            return newNo;
        }

        public int NowUnitCount => TargetSource.Count;
        public int MaxUnitCount => ConstUtility.GetMaxZoneName(Settings, Type);
        /// <summary>
        /// The grid's bound collection, or a new empty one when the grid is bound to something
        /// else.
        /// </summary>
        private ZoneNameCollection SourceItems => (Grid.DataSource as ZoneNameCollection) ?? new ZoneNameCollection();
        private ZoneNameCollection TargetSource => Settings.GetZoneNames(Type);
        /// <summary>
        /// Duplicate names are allowed only when none of these setting flags is true.
        /// </summary>
        private bool AllowDuplicateName => !Settings.IsCompliantSeries() && !Settings.Is512TouchScreen() && !Settings.IsBACnet() && !Settings.IsRemoteMonitor() && !Settings.IsSDCI();

        private void ValidateMaxUnit()
        {
            // Throws when the list already holds the maximum number of items.
            if (MaxUnitCount <= TargetSource.Count)
            {
                throw new ApplicationException(GetMessage(MessageID.OverMaxUnitLevel, ZoneNameText));
            }
        }

        private void ValidateCopy()
        {
            // Checks the selected rows in order: the i-th row (counting from 0) needs room for
            // count + i + 1 items, and its next free incremented name must fit the Name byte
            // limit.
            Grid.GetSelectedRows().Iterate((r, i) =>
            {
                if (MaxUnitCount < TargetSource.Count + i + 1)
                {
                    throw new ApplicationException(GetMessage(MessageID.OverMaxUnitLevel, ZoneNameText));
                }

                var target = SourceItems[r.Index];

                if (GetFreeIncrementName(target.Name).ByteLength() > Grid.GetColumn("Name").MaxLength)
                {
                    throw new ApplicationException(GetMessage(MessageID.AutoNumberingLimit));
                }
            });
        }

        private void Copy(ZoneNameEntity baseItem, int count = 1)
        {
            ZoneNameEntity nextItem = baseItem;
            // Each clone is made from the previous clone, so names and numbers step forward as a
            // chain from the base item.
            Enumerable.Range(0, count).Iterate(_ =>
            {
                var dst = nextItem.Clone();
                dst.No = GetNumberingNo();
                dst.Name = GetFreeIncrementName(dst.Name);
                TargetSource.Add(dst);
                nextItem = dst;
            });
        }

        public string GetFreeIncrementName(string name)
        {
            // The current names are read once, and IncrementString is applied again until the
            // result is not one of them.
            string[] names = TargetSource.GetZoneNames();
            string increment = StringUtils.IncrementString(name);
            while (names.Contains(increment))
            {
                increment = StringUtils.IncrementString(increment);
            }

            return increment;
        }

        protected override void Dispose(bool disposing)
        {
            // Releases the designer container along with the components it holds.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout: the grid is bound to a binding source typed as ZoneNameEntity so its
        /// columns exist before data arrives, the Name column is limited to 100, and only No and
        /// Name start visible.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ZoneNameEntity", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AfterName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Size");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ListDisplayValidity");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MonthlyReportTenantNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TallyClassification");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ZoneNameSettingGrid = new BasicGrid();
            this.ZoneNameEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ZoneNameFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.ZoneNameComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.ZoneNameSettingGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ZoneNameEntityBindingSource)).BeginInit();
            this.ZoneNameFlowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ZoneNameSettingGrid
            // 
            this.ZoneNameSettingGrid.DataSource = this.ZoneNameEntityBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ZoneNameSettingGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            appearance2.BackColor = System.Drawing.SystemColors.Control;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance2.TextHAlignAsString = "Center";
            appearance2.TextVAlignAsString = "Middle";
            ultraGridColumn1.CellAppearance = appearance2;
            ultraGridColumn1.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MaxWidth = 40;
            ultraGridColumn1.MinWidth = 40;
            ultraGridColumn1.Width = 40;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MaxLength = 100;
            ultraGridColumn2.MinWidth = 120;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn2.Width = 280;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.Hidden = true;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn6.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn6.MinWidth = 90;
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn6.Width = 150;
            ultraGridColumn7.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.Hidden = true;
            ultraGridColumn7.MinWidth = 100;
            ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn7.Width = 150;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.RowSelectorWidth = 35;
            this.ZoneNameSettingGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ZoneNameSettingGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ZoneNameSettingGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ZoneNameSettingGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance3.AlphaLevel = ((short)(240));
            appearance3.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ZoneNameSettingGrid.DisplayLayout.Override.ActiveCellAppearance = appearance3;
            this.ZoneNameSettingGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ZoneNameSettingGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ZoneNameSettingGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ZoneNameSettingGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ZoneNameSettingGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ZoneNameSettingGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            appearance4.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.ZoneNameSettingGrid.DisplayLayout.Override.CellAppearance = appearance4;
            this.ZoneNameSettingGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
            this.ZoneNameSettingGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ZoneNameSettingGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ZoneNameSettingGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ZoneNameSettingGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ZoneNameSettingGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ZoneNameSettingGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ZoneNameSettingGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ZoneNameSettingGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Resources.RowSelectorBlankImage;
            this.ZoneNameSettingGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Resources.RowSelectorBlankImage;
            this.ZoneNameSettingGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Resources.RowSelectorBlankImage;
            this.ZoneNameSettingGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ZoneNameSettingGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ZoneNameSettingGrid.DisplayLayout.UseFixedHeaders = true;
            this.ZoneNameSettingGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ZoneNameSettingGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ZoneNameSettingGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ZoneNameSettingGrid.Location = new System.Drawing.Point(0, 24);
            this.ZoneNameSettingGrid.Name = "ZoneNameSettingGrid";
            this.ZoneNameSettingGrid.SheetKey = null;
            this.ZoneNameSettingGrid.Size = new System.Drawing.Size(650, 221);
            this.ZoneNameSettingGrid.TabIndex = 0;
            this.ZoneNameSettingGrid.Text = "zonename";
            this.ZoneNameSettingGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.ZoneNameSettingGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ZoneNameEntityBindingSource
            // 
            this.ZoneNameEntityBindingSource.DataSource = typeof(ZoneNameEntity);
            // 
            // ZoneNameFlowLayoutPanel
            // 
            this.ZoneNameFlowLayoutPanel.Controls.Add(this.ZoneNameComboBox);
            this.ZoneNameFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.ZoneNameFlowLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.ZoneNameFlowLayoutPanel.Name = "ZoneNameFlowLayoutPanel";
            this.ZoneNameFlowLayoutPanel.Size = new System.Drawing.Size(650, 24);
            this.ZoneNameFlowLayoutPanel.TabIndex = 10;
            // 
            // ZoneNameComboBox
            // 
            this.ZoneNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ZoneNameComboBox.FormattingEnabled = true;
            this.ZoneNameComboBox.ItemHeight = 12;
            this.ZoneNameComboBox.Items.AddRange(new object[] {
            "フロア",
            "エリア",
            "月報用テナント",
            "テナント"});
            this.ZoneNameComboBox.Location = new System.Drawing.Point(0, 0);
            this.ZoneNameComboBox.Margin = new System.Windows.Forms.Padding(0);
            this.ZoneNameComboBox.Name = "ZoneNameComboBox";
            this.ZoneNameComboBox.Size = new System.Drawing.Size(200, 20);
            this.ZoneNameComboBox.TabIndex = 0;
            // 
            // ZoneNameGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ZoneNameSettingGrid);
            this.Controls.Add(this.ZoneNameFlowLayoutPanel);
            this.Name = "ZoneNameGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ZoneNameSettingGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ZoneNameEntityBindingSource)).EndInit();
            this.ZoneNameFlowLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
