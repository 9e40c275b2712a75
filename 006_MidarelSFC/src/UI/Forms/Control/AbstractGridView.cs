/*
 * A base WinForms user control wraps an Infragistics grid that a derived control supplies by
 * overriding Grid, and adds shared grid behaviour on top of it. A caller first runs the
 * three-argument Initialize, which stores the message manager, parameter and settings and hooks
 * the grid's data-error, cell-change and error events. The helpers then use that shared state to
 * fill drop-down columns from settings, fill or increment the selected cells column by column,
 * move the active cell up and down by key, and check exclusion characters before leaving edit
 * mode. Errors inside handlers and helpers are shown through ShowException, and edit operations
 * such as Add or Up throw unless a derived control overrides them.
 */
namespace Midarel.SFC.UI.Forms.Control
{
    using Infragistics.Win;
    using Infragistics.Win.UltraWinGrid;
    using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
    using Infragistics.Win.UltraWinMaskedEdit;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;
    using Midarel.Common;
    using Midarel.Common.Util;
    using Midarel.SFC;
    using Midarel.SFC.Entity;
    using Midarel.SFC.Extensions;
    using Midarel.SFC.Utilities;
    using Midarel.SFC.Utility;
    using Midarel.Entity;

    public class AbstractGridView : UserControl
    {
        /// <summary>
        /// Holds null until AddNoHeaderLabel creates it, so UpdateNoHeaderText may only be called
        /// after that.
        /// </summary>
        private Label NoHeaderLabel;

        #region プロパティ

        protected MessageManager Messenger
        {
            get; private set;
        }

        protected Parameter Parameter
        {
            get; private set;
        }

        protected Settings Settings
        {
            get; private set;
        }

        /// <summary>
        /// Every member that touches the grid goes through this property, so a derived control must
        /// override it before Initialize or any helper runs.
        /// </summary>
        public virtual BasicGrid Grid
        {
            get { throw new NotSupportedException(); }
        }

        public int VisibleRowCount
        {
            get { return Grid.GetDataRows().Count(); }
        }

        public bool HasSelectedRow
        {
            get { return Grid.GetSelectedRows().Any(); }
        }

        /// <summary>
        /// Passes true to GetDataRows, unlike VisibleRowCount, so the two can count different row
        /// sets.
        /// </summary>
        public bool HasVisibleRow
        {
            get { return Grid.GetDataRows(true).Any(); }
        }

        public bool HasInEditCell
        {
            get { return Grid.HasInEditCell; }
        }

        /// <summary>
        /// Reads Settings, which is null until the three-argument Initialize has run.
        /// </summary>
        protected SystemModelDefault SystemDefault
        {
            get { return Settings.SystemDefault(); }
        }

        /// <summary>
        /// Before Initialize, Parameter is null, so this and IsRunning return false.
        /// </summary>
        public bool IsSecretMode
        {
            get { return Parameter?.SecretMode == true; }
        }
        public bool IsRunning
        {
            get { return Parameter?.IsRunning == true; }
        }

        #endregion

        #region デリケート定義

        public delegate void CellClickHandler(object sender, SelectRowDataEventArgs e);

        public delegate void CellDoubleClickHandler(object sender, SelectRowDataEventArgs e);

        public delegate void DataChangedHandler<T>(object sender, DataChangedEventArgs<T> e) where T : struct;

        public delegate void GridOperationHandler(object sender, GridOperationEventArgs e);

        #endregion

        #region イベント

        public event CellClickHandler CellClick;

        public event CellDoubleClickHandler CellDoubleClick;

        public event GridOperationHandler GridOperation;

        public event EventHandler Edited;

        protected virtual void OnCellClick(SelectRowDataEventArgs e)
        {
            this.CellClick?.Invoke(this, e);
        }

        protected virtual void OnCellDoubleClick(SelectRowDataEventArgs e)
        {
            this.CellDoubleClick?.Invoke(this, e);
        }

        protected virtual void OnGridOperation(GridOperationEventArgs e)
        {
            this.GridOperation?.Invoke(this, e);
        }

        protected virtual void OnEdited(EventArgs e)
        {
            this.Edited?.Invoke(this, e);
        }

        /// <summary>
        /// Convenience overload that raises Edited with a new, empty EventArgs.
        /// </summary>
        protected virtual void OnEdited()
        {
            this.Edited?.Invoke(this, new EventArgs());
        }

        #endregion

        #region メソッド

        /// <summary>
        /// Settings is assigned only after the two-argument overload returns, so an override of
        /// that overload still sees the Settings value from before this call.
        /// </summary>
        public virtual void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            this.Initialize(message, parameter);
            Settings = settings;
        }

        /// <summary>
        /// The edit operations from here to Down throw NotSupportedException unless a derived
        /// control overrides them.
        /// </summary>
        public virtual void SetValue()
        {
            throw new NotSupportedException();
        }

        public virtual void Add()
        {
            throw new NotSupportedException();
        }

        public virtual void Remove()
        {
            throw new NotSupportedException();
        }

        public virtual void Copy(int count)
        {
            throw new NotSupportedException();
        }

        public virtual void MultiCopy(int count)
        {
            throw new NotSupportedException();
        }

        public virtual void Insert()
        {
            throw new NotSupportedException();
        }

        public virtual void Up()
        {
            throw new NotSupportedException();
        }

        public virtual void Down()
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Lets a caller commit a pending edit before an operation; when the grid refuses to leave
        /// edit mode, for example after the data-error prompt, the OperationCanceledException tells
        /// the caller to stop.
        /// </summary>
        public void ValidateEditMode()
        {
            if (!this.Grid.HasInEditCell) return;

            this.Grid.PerformAction(UltraGridAction.ExitEditMode);
            if (this.Grid.HasInEditCell) throw new OperationCanceledException();
        }

        public void UpdateNoHeaderText(string text)
        {
            this.NoHeaderLabel.Text = text;
        }

        /// <summary>
        /// Turns on AutoEditMode and attaches the three private handlers that give every derived
        /// grid the same numeric-blank, data-error and paste-error behaviour.
        /// </summary>
        protected virtual void Initialize(MessageManager message, Parameter parameter)
        {
            this.Messenger = message;
            this.Parameter = parameter;

            this.Grid.DisplayLayout.Override.AutoEditMode = DefaultableBoolean.True;
            this.Grid.CellDataError += this.Grid_CellDataError;
            this.Grid.CellChange += this.Grid_CellChange;
            this.Grid.Error += this.Grid_Error;
        }

        /// <summary>
        /// EndUpdate runs in finally, so grid painting resumes even when the action throws.
        /// </summary>
        protected void TryBeginUpdate(Action action)
        {
            try
            {
                this.Grid.BeginUpdate();
                action();
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// Places a label over the corner cell where the row-selector column meets the header row.
        /// Example: a grid at (10, 20) with a 40-pixel selector and a 24-pixel header gives a label
        /// at (12, 22) sized 38 by 22, inset 2 pixels from the corner.
        /// </summary>
        protected void AddNoHeaderLabel()
        {
            this.NoHeaderLabel = new Label()
            {
                TabIndex = 1,
                Name = nameof(NoHeaderLabel),
                BackColor = Color.Transparent,
                FlatStyle = FlatStyle.Flat,
                TextAlign = ContentAlignment.MiddleCenter,
                Text = GetMessage(MessageID.MNo0006),
                Location = new Point(this.Grid.Location.X + 2, this.Grid.Location.Y + 2),
                Size = new Size(this.Grid.BaseBand.RowSelectorWidthResolved - 2, this.Grid.BaseBand.TotalHeaderHeight - 2),
            };

            this.Controls.Add(this.NoHeaderLabel);
            // Brings the label in front of the grid so the grid does not draw over it.
            this.NoHeaderLabel.BringToFront();
        }

        protected void SetInterfaceHeaderCaption(string columnKey)
        {
            // Changes the caption only when one of these three settings is true; otherwise the
            // designer caption stays.
            if (this.Settings.Is512TouchScreen() || this.Settings.IsBACnet() || this.Settings.IsMultiRemote())
            {
                this.Grid.GetColumn(columnKey).Header.Caption = this.GetMessage(MessageID.MNo0273);
            }
        }

        protected void UpdateInterfaceDropDownItems(string columnKey)
        {
            var server = Settings.TargetServer();
            // Only the first TcsNetCount interfaces are offered, and each item uses the interface
            // number both as value and as displayed text.
            var items = server.TcsNetInterface
                .Take(server.TcsNetCount)
                .Select(x => new ValueListItem(x.InterfaceNo, $"{x.InterfaceNo}"))
                .ToArray();

            var list = new ValueList();
            this.Grid.SetValueListHeight(list);
            list.ValueListItems.AddRange(items);
            var column = Grid.GetColumn(columnKey);
            column.ValueList = list;
            // A single choice leaves nothing to pick, so the column is enabled only when there are
            // two or more items.
            column.SetEnabled(items.Length > 1);
        }

        protected void UpdateChannelDropDownItems(string columnKey, IOFunctions function, bool updateEnabled = true)
        {
            var items = Settings.TargetInterfaces(function)
                .Select(x => new ValueListItem(x.UniqueNo, x.Channel.Name))
                .ToArray();

            // Item 0 is kept as a fixed first entry, and the entries after it are rebuilt.
            var list = GetFixedFirstValueList(Grid.GetColumn(columnKey));

            // The fixed first entry is read before Clear and added back, so it stays in front of
            // the rebuilt channel items.
            var item = list.ValueListItems[0];
            if (function == IOFunctions.PowerMeter)
            {
                // For power meters the first entry's text depends on whether any channel exists,
                // choosing between two messages.
                item.DisplayText = items.Any() ? GetMessage(MessageID.MNo2026) : GetMessage(MessageID.MNo2025);
            }
            list.ValueListItems.Clear();
            list.ValueListItems.Add(item);
            list.ValueListItems.AddRange(items);

            // Callers can pass false to rebuild the list and leave the column's enabled state
            // unchanged.
            if (updateEnabled) UpdateEnabledDropDownColumn(columnKey);
        }

        /// <summary>
        /// Refreshes the floor, area and tenant columns, which must exist under the keys FloorNo,
        /// AreaNo and TenantNo.
        /// </summary>
        protected void UpdateZoneNameDropDownItems()
        {
            UpdateZoneNameDropDownItems(ZoneNameItems.Floor);
            UpdateZoneNameDropDownItems(ZoneNameItems.Area);
            UpdateZoneNameDropDownItems(ZoneNameItems.Tenant);
        }

        protected void UpdateZoneNameDropDownItems(ZoneNameItems type)
        {
            // MonthlyReportTenant has no column here, so it is skipped; any other type that is
            // neither Area nor Floor maps to the TenantNo column.
            if (type == ZoneNameItems.MonthlyReportTenant) return;

            var column = type == ZoneNameItems.Area ? Grid.GetColumn("AreaNo")
                : type == ZoneNameItems.Floor ? Grid.GetColumn("FloorNo")
                : Grid.GetColumn("TenantNo");

            // Only names marked for display are listed, and a name that is null or empty is shown
            // as a single space.
            var items = Settings.GetZoneNames(type)
                .Where(x => x.ListDisplayValidity == ListDisplays.Display)
                .Select(x => new ValueListItem(x.No, string.IsNullOrEmpty(x.Name) ? " " : x.Name))
                .ToArray();

            var list = GetFixedFirstValueList(column);

            // Same rebuild as the channel list: the kept first entry goes back in, followed by the
            // current zone names.
            var item = list.ValueListItems[0];
            list.ValueListItems.Clear();
            list.ValueListItems.Add(item);
            list.ValueListItems.AddRange(items);

            this.UpdateEnabledDropDownColumn(column.Key);
        }

        /// <summary>
        /// The drop-down list of a channel or zone column, whose first entry (0, "none") stays
        /// fixed. The designers hold no lists, so a column without one gets a list of that entry.
        /// </summary>
        private ValueList GetFixedFirstValueList(UltraGridColumn column)
        {
            if (column.ValueList is ValueList list && list.ValueListItems.Count > 0) return list;

            list = new ValueList();
            this.Grid.SetValueListHeight(list);
            list.ValueListItems.Add(new ValueListItem(0, " "));
            column.ValueList = list;
            return list;
        }

        /// <summary>
        /// With only the fixed first entry the column is disabled; a column with no ValueList keeps
        /// its state.
        /// </summary>
        protected void UpdateEnabledDropDownColumn(string columnKey)
        {
            var column = this.Grid.GetColumn(columnKey);
            if (!(column.ValueList is ValueList list)) return;

            column.SetEnabled(list.ValueListItems.Count > 1);
        }

        /// <summary>
        /// Cancels any selection that contains whole rows or whole columns, leaving only cell
        /// selection; a derived grid must attach this handler itself.
        /// </summary>
        protected void Grid_BeforeSelectChange(object sender, BeforeSelectChangeEventArgs e)
        {
            try
            {
                if (e.NewSelections.Columns.Count > 0 || e.NewSelections.Rows.Count > 0)
                {
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// Moves the active cell one row up or down while keeping its column; a derived grid
        /// attaches this to KeyDown. While a cell is being edited the arrow keys are left to the
        /// editor.
        /// </summary>
        protected void Grid_KeyDownForRowMove(object sender, KeyEventArgs e)
        {
            try
            {
                if (Grid.HasInEditCell) return;

                UltraGridAction? actionKey;

                switch (e.KeyCode)
                {
                    case Keys.Up:
                        actionKey = UltraGridAction.AboveCell;
                        break;
                    case Keys.Down:
                        actionKey = UltraGridAction.BelowCell;
                        break;
                    default:
                        actionKey = null;
                        break;
                }

                if (!actionKey.HasValue) return;
                // A negative column index means there is no usable active cell, so nothing moves.
                var column = Grid.ActiveCell.GetOrDefault(x => x.Column.Index, -1);
                if (column < 0) return;

                this.TryBeginUpdate(() =>
                {
                    // The grid action moves the active row; the cell is then put back on the saved
                    // column index and selected.
                    Grid.PerformAction(actionKey.Value, false, false);
                    Grid.ActiveCell = Grid.ActiveRow.Cells[column];
                    Grid.ActiveCell.Selected = true;
                    // Marking the key handled keeps the grid from also running its own arrow-key
                    // handling after this move.
                    e.Handled = true;
                });
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// Cells are grouped by column, and in each group the cell with the lowest VisibleIndex
        /// gives its value to every selected cell of that column. Example: with B2 to B4 selected
        /// and B2 holding X, all three become X; other columns are filled independently.
        /// </summary>
        protected void CopyValueFromTopCell()
        {
            try
            {
                Grid.BeginUpdate();

                this.Grid.GetSelectedCells()
                    .GroupBy(c => c.Column.Index, c => c)
                    .Iterate(g =>
                    {
                        var baseValue = g.OrderBy(c => c.Row.VisibleIndex).FirstOrDefault().GetOrDefault(c => c.Value);

                        g.Iterate(c => c.Value = baseValue);
                    });
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// Like CopyValueFromTopCell, but each lower cell in a column gets the text after the one
        /// above it, produced by StringUtils.IncrementString.
        /// </summary>
        protected void IncrementValueFromTopCell()
        {
            try
            {
                Grid.BeginUpdate();

                this.Grid.GetSelectedCells()
                    .GroupBy(c => c.Column.Index, c => c)
                    .Iterate(g =>
                    {
                        var baseValue = g.OrderBy(c => c.Row.VisibleIndex).FirstOrDefault().GetOrDefault(c => c.Value);
                        string incrementText = Convert.ToString(baseValue);
                        var decimalValue = default(decimal);

                        // Numeric values are split unless the column is a plain Edit column.
                        // Example: 3.5 gives the fraction 0.5 and the text 3, so increments run on
                        // 3 and the fraction is added back for double columns.
                        if (double.TryParse(incrementText, out var value) && this.Grid.GetColumn(g.Key).Style != ColumnStyle.Edit)
                        {
                            decimalValue = (decimal)value % 1m;
                            incrementText = ((int)value).ToString();
                        }

                        if (incrementText != null)
                        {
                            // An empty top cell starts the sequence from 0.
                            incrementText = incrementText.IsNotEmpty() ? incrementText : "0";
                            // The top cell keeps its value; each later cell, in visible order,
                            // receives the next increment of the running text.
                            g.OrderBy(c => c.Row.VisibleIndex).Skip(1).Iterate(c =>
                            {
                                incrementText = StringUtils.IncrementString(incrementText);

                                // An int MaxValue bounds an integer result and a double MaxValue
                                // bounds a double result; any other column gets the text fitted to
                                // its byte MaxLength.
                                if (c.Column.MaxValue is int intMaximum && int.TryParse(incrementText, out int intValue))
                                {
                                    c.Value = intValue.WithInUpper(intMaximum);
                                }
                                else if (c.Column.MaxValue is double doubleMaxmum && double.TryParse(incrementText, out double doubleValue))
                                {
                                    doubleValue += (double)decimalValue;
                                    c.Value = doubleValue.WithInUpper(doubleMaxmum);
                                }
                                else
                                {
                                    c.Value = incrementText.AdjustMaxByte(c.Column.MaxLength);
                                }
                            });
                        }
                        else
                        {
                            g.Iterate(c => c.Value = baseValue);
                        }
                    });
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// Reports whether the next increment of the text would need more bytes than the column's
        /// MaxLength. Empty text gives false, and with canValidateLastNumber so does text whose
        /// last character is not numeric.
        /// </summary>
        protected bool IsOverIncrementStringLength(string columnKey, string text, bool canValidateLastNumber = false)
        {
            if (string.IsNullOrEmpty(text)) return false;
            if (canValidateLastNumber && !text.IsNumericLastChar()) return false;

            return StringUtils.IncrementString(text).ByteLength() > Grid.GetColumn(columnKey).MaxLength;
        }

        /// <summary>
        /// Returns false when the active cell text has no exclusion character; otherwise asks the
        /// MNo0902 question and returns true only on OK.
        /// </summary>
        protected bool CanCancelEditExclusionCharacter()
        {
            if (!StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Grid.ActiveCell?.Text, Settings.SystemType))
            {
                return false;
            }

            return this.ShowConfirmMessageIsOK(MessageID.MNo0902, MessageBoxIcon.Question);
        }

        /// <summary>
        /// The limit is looked up by form name, grid name, searchKey or else columnKey, the
        /// wildcard and valueNo; with no matching entry the column's MaxLength is left as it is.
        /// </summary>
        protected void SetInputMaxLength(string columnKey, string searchKey = null, string valueNo = null)
        {
            var item = this.Settings.SheetSetting()
                .GetInputLimit(this.Grid.FindForm()?.Name, this.Grid.Name, searchKey ?? columnKey, "*", valueNo);

            if (item == null) return;

            this.Grid.GetColumn(columnKey).MaxLength = item.LimitInputByte;
        }

        /// <summary>
        /// Checks only Edit-style cells for exclusion characters. On OK the exit is cancelled and
        /// the cell stays in edit mode; on Cancel the grid is told to enter edit mode again.
        /// </summary>
        protected void Grid_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            try
            {
                if (Grid.ActiveCell?.StyleResolved != ColumnStyle.Edit) return;
                if (!StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Grid.ActiveCell?.Text, Settings.SystemType))
                {
                    return;
                }

                if (this.ShowConfirmMessageIsOK(MessageID.MNo0902, MessageBoxIcon.Question))
                {
                    e.Cancel = true;
                }
                else
                {
                    Grid.PerformAction(UltraGridAction.EnterEditMode);
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// Returns an empty prefix unless T2C links are supported; otherwise the unit-count limit
        /// factor chooses an outdoor or indoor message with its value, or empty for neither.
        /// </summary>
        protected string GetPrefixMessageOutdoorCaution(int interfaceNo)
        {
            if (!SystemDefault.SupportT2cLink) return string.Empty;

            var item = ConstUtility.GetLegacyUnitCountLimitFactor(this.Settings, interfaceNo);
            return item.Key.IsOutdoor()
                ? GetMessage(MessageID.MNo2018, item.Value)
                : item.Key.IsIndoor()
                    ? GetMessage(MessageID.MNo2019, item.Value)
                    : string.Empty;
        }

        protected internal string GetMessage(MessageID messageID)
        {
            return this.Messenger.GetMessage(messageID);
        }

        protected internal string GetMessage(MessageID messageID, params object[] args)
        {
            return this.Messenger.GetMessage(messageID, args);
        }

        /// <summary>
        /// All message boxes use the grid's form as owner and its Text as caption; a prefix, when
        /// given, is placed before the message text.
        /// </summary>
        protected void ShowMessage(MessageID messageID, MessageBoxIcon icons, params object[] args)
        {
            MessageBox.Show(this.Grid.FindForm(), this.GetMessage(messageID, args), this.Grid.FindForm()?.Text, MessageBoxButtons.OK, icons);
        }

        protected void ShowMessage(MessageID messageID, string prefixMessage, MessageBoxIcon icons, params object[] args)
        {
            MessageBox.Show(this.Grid.FindForm(), prefixMessage + this.GetMessage(messageID, args), this.Grid.FindForm()?.Text, MessageBoxButtons.OK, icons);
        }

        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxIcon icons, params object[] args)
        {
            return MessageBox.Show(this.Grid.FindForm(), this.GetMessage(messageID, args), this.Grid.FindForm()?.Text, MessageBoxButtons.OKCancel, icons);
        }

        protected bool ShowConfirmMessageIsOK(MessageID messageID, MessageBoxIcon icons, params object[] args)
        {
            return this.ShowConfirmMessage(messageID, icons, args).IsOK();
        }

        protected bool ShowConfirmMessageIsCancel(MessageID messageID, MessageBoxIcon icons, params object[] args)
        {
            return this.ShowConfirmMessage(messageID, icons, args).IsCancel();
        }

        protected DialogResult ShowConfirmMessage(MessageID messageID, string prefixMessage, MessageBoxIcon icons, params object[] args)
        {
            return MessageBox.Show(this.Grid.FindForm(), prefixMessage + this.GetMessage(messageID, args), this.Grid.FindForm()?.Text, MessageBoxButtons.OKCancel, icons);
        }

        protected bool ShowConfirmMessageIsOK(MessageID messageID, string prefixMessage, MessageBoxIcon icons, params object[] args)
        {
            // Compares the result directly instead of calling IsOK, but checks the same OK button.
            return this.ShowConfirmMessage(messageID, prefixMessage, icons, args) == DialogResult.OK;
        }

        protected bool ShowConfirmMessageIsCancel(MessageID messageID, string prefixMessage, MessageBoxIcon icons, params object[] args)
        {
            return this.ShowConfirmMessage(messageID, prefixMessage, icons, args) == DialogResult.Cancel;
        }

        protected void ShowApplicationException(Exception ex)
        {
            MessageBox.Show(this.Grid.FindForm(), ex.Message, this.Grid.FindForm()?.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        protected void ShowException(Exception ex)
        {
            // The exception is traced before the dialog, and the generic MNo0001 text is shown
            // unless it comes back null or empty, in which case the exception's own message is
            // used.
            Trace.Write(ex, true);
            var message = GetMessage(MessageID.MNo0001);
            if (string.IsNullOrEmpty(message))
            {
                message = ex.Message;
            }

            MessageBox.Show(this.Grid.FindForm(), message, this.Grid.FindForm()?.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        #endregion

        #region イベントハンドラ

        /// <summary>
        /// For a value the cell cannot accept, asks MNo0902; Cancel makes the cell leave edit mode,
        /// OK keeps the grid's StayInEditMode value. Forced exits are left untouched.
        /// </summary>
        private void Grid_CellDataError(object sender, CellDataErrorEventArgs e)
        {
            try
            {
                if (e.ForceExit) return;

                if (ShowConfirmMessageIsCancel(MessageID.MNo0902, MessageBoxIcon.Question))
                {
                    e.StayInEditMode = false;
                }
                // Set on every path past ForceExit, so the grid's own Error event does not follow
                // the prompt.
                e.RaiseErrorEvent = false;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// For every integer and double style, a cell whose raw text is blank or whitespace gets
        /// the editor value 0, so clearing a numeric cell shows zero.
        /// </summary>
        private void Grid_CellChange(object sender, CellEventArgs e)
        {
            try
            {
                switch (e.Cell.StyleResolved)
                {
                    case ColumnStyle.Double:
                    case ColumnStyle.DoublePositive:
                    case ColumnStyle.DoubleNonNegative:
                    case ColumnStyle.DoubleWithSpin:
                    case ColumnStyle.DoublePositiveWithSpin:
                    case ColumnStyle.DoubleNonNegativeWithSpin:
                    case ColumnStyle.Integer:
                    case ColumnStyle.IntegerPositive:
                    case ColumnStyle.IntegerNonNegative:
                    case ColumnStyle.IntegerWithSpin:
                    case ColumnStyle.IntegerPositiveWithSpin:
                    case ColumnStyle.IntegerNonNegativeWithSpin:
                        if (string.IsNullOrWhiteSpace(e.Cell.GetText(MaskMode.Raw)))
                        {
                            e.Cell.EditorResolved.Value = 0;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void Grid_Error(object sender, ErrorEventArgs e)
        {
            try
            {
                // Errors from a multi-cell paste are cancelled, which suppresses the grid's own
                // error display; other error types pass through.
                if (e.ErrorType == ErrorType.MultiCellOperation && e.MultiCellOperationErrorInfo.Operation == MultiCellOperation.Paste)
                {
                    e.Cancel = true;
                }

            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        #endregion
    }
}
