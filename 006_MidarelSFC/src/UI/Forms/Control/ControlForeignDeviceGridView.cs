/*
 * Edits the foreign-device list held in Settings.ControlCommunicationSetting.ForeignDevices
 * through a grid bound to an array of view models built from that list. Add and Delete change both
 * the settings list and a fresh view-model array, then renumber No and raise OnEdited. Cell edits
 * reject an IP address already used by another row and copy a changed TransmissionInterval to
 * every row, so all devices share one interval. ValidateGrid throws on the first row whose IP
 * address or subnet mask does not parse.
 */
using System;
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
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class ControlForeignDeviceGridView : AbstractGridView
    {
        public override BasicGrid Grid
        {
            get { return ControlForeignDeviceGrid; }
        }

        private ControlForeignDeviceViewModel[] SourceItems
        {
            // The designer binds the grid to a BindingSource, so until SetValue or a SetDataSource
            // call assigns an array this returns an empty array; handlers index it by grid row
            // index, which assumes rows and array order match.
            get { return Grid.DataSource as ControlForeignDeviceViewModel[] ?? new ControlForeignDeviceViewModel[0]; }
        }

        public ControlForeignDeviceGridView()
        {
            InitializeComponent();
            // With no grid there is nothing to attach handlers to, and every handler below
            // dereferences Grid.
            if (Grid == null)
            {
                return;
            }
            Grid.InitializeRow += Grid_InitializeRow;
            Grid.AfterSelectChange += Grid_AfterSelectChange;
            Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Ends any open cell edit when focus leaves the grid.
            Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
            ControlForeignDeviceAddButton.Click += (_, __) => AddButton_Click();
            ControlForeignDeviceDeleteButton.Click += (_, __) => DeleteButton_Click();
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();
                // Only row 0 keeps an editable TransmissionInterval; later rows disable it and
                // hide its text, so the shared value is shown once. Returning here still runs the
                // finally block and its EndUpdate.
                if (e.Row.Index < 1)
                {
                    return;
                }
                UltraGridCell cell = e.Row.Cells["TransmissionInterval"];
                cell.SetEnabled(false);
                cell.Appearance.ForeColor = Color.Transparent;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            try
            {
                ControlForeignDeviceDeleteButton.Enabled = HasSelectedRow;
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
                if (e.Cell.Column.Key.IsKeyword("IPAddress"))
                {
                    // The entered address is normalized first, and an empty result is accepted
                    // without a duplicate check.
                    string newValue = StringUtility.FixGridAddressValue(e.NewValue?.ToString() ?? string.Empty, false);
                    string oldValue = SourceItems[e.Cell.Row.Index].GetSetting().IPAddress;
                    if (newValue.IsEmpty())
                    {
                        return;
                    }
                    if (SourceItems.Any(s => !string.Equals(oldValue, s.GetSetting().IPAddress) && string.Equals(newValue, s.GetSetting().IPAddress)))
                    {
                        ShowMessage(MessageID.DuplicateIPAddress, MessageBoxIcon.Exclamation);
                        e.Cancel = true;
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
                Grid.BeginUpdate();
                if (e.Cell.Column.Key.IsKeyword("TransmissionInterval"))
                {
                    ControlForeignDeviceViewModel current = SourceItems[e.Cell.Row.Index];
                    // Editing any row's interval to 120 sets every item to 120, which keeps the
                    // single-interval rule.
                    SourceItems.Iterate(s => s.TransmissionInterval = current.TransmissionInterval);
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                // OnEdited is raised from finally, so it fires even when the update threw.
                OnEdited(new EventArgs());
            }
        }

        public override void Initialize(MessageManager message, Midarel.SFC.Entity.Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            AddNoHeaderLabel();
        }

        public override void SetValue()
        {
            TryBeginUpdate(() =>
            {
                Grid.DataSource = Settings.ControlCommunicationSetting.ForeignDevices
                    .Select(x => new ControlForeignDeviceViewModel(x, Settings))
                    .ToArray();
                // The handler ignores its arguments, so null is passed only to refresh the delete
                // button for the new rows.
                Grid_AfterSelectChange(this, null);
            });
        }

        public void ValidateGrid()
        {
            // Rows are checked in grid order, and the thrown exception names the column and row of
            // the first failure.
            Grid.GetDataRows(false).Iterate(r =>
            {
                ControlForeignDeviceEntity setting = SourceItems[r.Index].GetSetting();
                IPAddress address;
                if (!IPAddress.TryParse(setting.IPAddress, out address))
                {
                    throw new InadequateInputGridException(MessageID.InvalidInputValue, Grid, "IPAddress", r.Index);
                }
                if (!IPAddress.TryParse(setting.SubnetMask, out address))
                {
                    throw new InadequateInputGridException(MessageID.InvalidInputValue, Grid, "SubnetMask", r.Index);
                }
            });
        }

        private void AddButton_Click()
        {
            try
            {
                // The limit is checked against the settings list, not the grid rows.
                if (SystemDefault.MaxForeignDevice <= Settings.ControlCommunicationSetting.ForeignDevices.Count)
                {
                    // The message names the hosting tab page when there is one, otherwise the
                    // IPAddress column caption.
                    string target = Parent is UltraTabPageControl ? Parent.Text : Grid.GetColumn("IPAddress").Header.Caption;
                    throw new ApplicationException(GetMessage(MessageID.RegistrationLimitExceeded, new object[] { target }));
                }
                TryBeginUpdate(() =>
                {
                    ControlForeignDeviceEntity entity = new ControlForeignDeviceEntity
                    {
                        TransmissionInterval = SourceItems.FirstOrDefault().GetOrDefault(x => x.TransmissionInterval, 60)
                    };
                    Settings.ControlCommunicationSetting.ForeignDevices.Add(entity);
                    ControlForeignDeviceViewModel[] items = SourceItems
                        .Concat(new[] { new ControlForeignDeviceViewModel(entity, Settings) })
                        .ToArray();
                    // Renumbers No from 1 in array order, so the appended row becomes count + 1.
                    items.Iterate((s, i) => s.No = i + 1);
                    Grid.SetDataSource(items);
                    OnEdited(new EventArgs());
                });
            }
            catch (ApplicationException ex)
            {
                // The registration-limit error is shown as an application message; anything else
                // goes to ShowException.
                ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void DeleteButton_Click()
        {
            try
            {
                if (!HasSelectedRow)
                {
                    return;
                }
                // Any answer other than OK leaves the list unchanged.
                if (ShowConfirmMessage(MessageID.ConfirmDelete, MessageBoxIcon.Question) != DialogResult.OK)
                {
                    return;
                }
                TryBeginUpdate(() =>
                {
                    // Selected view models are captured before anything is removed, while row
                    // indices still match SourceItems.
                    ControlForeignDeviceViewModel[] removes = Grid.GetSelectedRows(false)
                        .Select(r => SourceItems[r.Index])
                        .ToArray();
                    removes.Iterate(v => Settings.ControlCommunicationSetting.ForeignDevices.Remove(v.GetSetting()));
                    ControlForeignDeviceViewModel[] remains = SourceItems
                        .Where(x => !removes.Any(r => ReferenceEquals(r, x)))
                        .ToArray();
                    remains.Iterate((s, i) => s.No = i + 1);
                    Grid.SetDataSource(remains);
                    OnEdited(new EventArgs());
                });
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }
    }
}
