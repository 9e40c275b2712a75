/*
 * Edits the control-link list in the settings through a grid with add and delete buttons. Each
 * grid row is a ControlLinkViewModel built from an entry of
 * Settings.ControlCommunicationSetting.Links, and rows are matched to view models by row index, so
 * the data source array must stay in row order. Cell edits apply port bounds, update dependent
 * cells and raise ControlIndoorCategoryChanged. Deleting renumbers the remaining links and
 * rewrites the indoor control inputs that referred to them by number.
 */
using System.ComponentModel;
using System.Linq;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Midarel;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
	public class ControlLinkGridView : AbstractGridView
	{
		private IContainer components;

		private const int MaxPortNo = 65535;

		private const int MinPortNo = 0;

		/// <summary>
		/// Cap on the number of links, and the upper bound for auto-assigned ServerNo and SignalNo;
		/// it matches the 1..128 range of those grid columns.
		/// </summary>
		private const int MaxSettings = 128;

		internal global::VALRIVIA.Framework.UI.Forms.Control.BasicButton ControlLinkAddButton;

		internal global::VALRIVIA.Framework.UI.Forms.Control.BasicButton ControlLinkDeleteButton;

		private BasicGrid ControlLinkGrid;

		private System.Windows.Forms.BindingSource ControlLinkEntityBindingSource;

		internal System.Windows.Forms.Panel ControlLinkRightPanel;

		public override BasicGrid Grid => ControlLinkGrid;

		/// <summary>
		/// Row index is used directly as an array index. Before a view-model array is set (the
		/// designer binds a BindingSource), this yields an empty array.
		/// </summary>
		private ControlLinkViewModel[] SourceItems => (ControlLinkGrid.DataSource as ControlLinkViewModel[]) ?? new ControlLinkViewModel[0];

		/// <summary>
		/// Raised after a SignalName or IOFunction edit and after rows are deleted.
		/// </summary>
		public event System.EventHandler ControlIndoorCategoryChanged;

		public ControlLinkGridView()
		{
			InitializeComponent();
			if (Grid != null)
			{
				Grid.AfterSelectChange += Grid_AfterSelectChange;
				Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
				Grid.AfterCellUpdate += Grid_AfterCellUpdate;
				Grid.BeforeExitEditMode += Grid_BeforeExitEditMode;
				// Leaving the grid commits any cell still in edit mode, so its value reaches the
				// view model before other code reads it.
				Grid.LostFocus += delegate
				{
					Grid.PerformAction(UltraGridAction.ExitEditMode);
				};
				ControlLinkAddButton.Click += delegate
				{
					AddButton_Click();
				};
				ControlLinkDeleteButton.Click += delegate
				{
					DeleteButton_Click();
				};
			}
		}

		private void OnControlIndoorCategoryChanged()
		{
			this.ControlIndoorCategoryChanged?.Invoke(this, new System.EventArgs());
		}

		private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
		{
			try
			{
				ControlLinkDeleteButton.Enabled = HasSelectedRow;
			}
			catch (System.Exception ex)
			{
				ShowException(ex);
			}
		}

		private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
		{
			try
			{
				// Changing IOFunction can orphan indoor inputs that use the row's current
				// function. If the user declines the confirmation, ValidateRemove throws
				// OperationCanceledException and the edit is cancelled.
				if (e.Cell.Column.Key.IsKeyword("IOFunction"))
				{
					ValidateRemove(SourceItems[e.Cell.Row.Index]);
				}
			}
			catch (System.OperationCanceledException)
			{
				e.Cancel = true;
			}
			catch (System.Exception ex)
			{
				ShowException(ex);
			}
		}

		private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
		{
			try
			{
				// EndUpdate and OnEdited sit in finally, so they run even when handling a column
				// throws.
				Grid.BeginUpdate();
				var key = e.Cell.Column.Key;
				var source = SourceItems[e.Cell.Row.Index];
				if (key.IsKeyword($"{nameof(source.PortNo)}"))
				{
					// Passes PortNo through WithIn with the port bounds 65535 and 0.
					source.PortNo = source.PortNo.WithIn(65535, 0);
				}
				else if (key.IsKeyword($"{nameof(source.SignalName)}"))
				{
					OnControlIndoorCategoryChanged();
				}
				else if (key.IsKeyword($"{nameof(source.IOFunction)}"))
				{
					// A new IO function changes which GeneralSignal and ObjectType choices apply,
					// so that row's cells are rebuilt.
					UpdateEnabledCell(e.Cell.Row);
					OnControlIndoorCategoryChanged();
				}
			}
			catch (System.Exception ex)
			{
				ShowException(ex);
			}
			finally
			{
				Grid.EndUpdate();
				OnEdited(new System.EventArgs());
			}
		}

		public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Midarel.SFC.Entity.Parameter parameter, Midarel.Entity.Settings settings)
		{
			base.Initialize(message, parameter, settings);
			// UpdateEnabledCell clones the ObjectType value list installed here. Without it, that
			// method only handles the GeneralSignal cell.
			InitializeDropDownList();
			AddNoHeaderLabel();
		}

		public override void SetValue()
		{
			TryBeginUpdate(delegate
			{
				UpdateDataSource();
				// The handler ignores its event args, so null is passed just to refresh the delete
				// button state.
				Grid_AfterSelectChange(this, null);
			});
		}

		/// <summary>
		/// Links sharing a ServerNo must differ in SignalNo and in IOFunction (None excepted); the
		/// error points at the second row of the first pair that does not. Then every row needs a
		/// non-blank signal name and a parsable IP address. The first failure throws, so only one
		/// problem is reported at a time.
		/// </summary>
		public void ValidateGrid()
		{
			(from r in Grid.GetDataRows()
				select (Row: r, Source: SourceItems[r.Index])).GroupBy(x => x.Source.ServerNo).Where(x => x.Skip(1).Any())
				.Iterate(delegate(IGrouping<int, (UltraGridRow Row, ControlLinkViewModel Source)> x)
				{
					// Only servers with two or more rows reach here. GroupBy keeps
					// first-appearance order. For example, rows 1 and 3 with ServerNo 2 and
					// SignalNo 5 report row 3.
					var sameSignal = x.GroupBy(y => y.Source.SignalNo).FirstOrDefault(y => y.Skip(1).Any());
					if (sameSignal != null)
					{
						throw new InadequateInputGridException(GetMessage(MessageID.ES207, Grid.GetColumn("ServerNo").Header.Caption, Grid.GetColumn("SignalNo").Header.Caption), Grid, "ServerNo", sameSignal.Skip(1).First().Row.Index);
					}
					var sameFunction = x.Where(y => y.Source.IOFunction != IOFunctions.None).GroupBy(y => y.Source.IOFunction).FirstOrDefault(y => y.Skip(1).Any());
					if (sameFunction != null)
					{
						throw new InadequateInputGridException(GetMessage(MessageID.ES207, Grid.GetColumn("ServerNo").Header.Caption, Grid.GetColumn("IOFunction").Header.Caption), Grid, "ServerNo", sameFunction.Skip(1).First().Row.Index);
					}
				});
			Grid.GetDataRows().Iterate(delegate(UltraGridRow r)
			{
				ControlLinkEntity data = SourceItems[r.Index].GetSetting();
				if (string.IsNullOrWhiteSpace(data.SignalName))
				{
					// The message shows a 1-based row number, while the exception carries the
					// 0-based index.
					string message = GetMessage(MessageID.ES214, Grid.GetColumn("SignalName").Header.Caption, r.Index + 1);
					int index = r.Index;
					throw new InadequateInputGridException(message, Grid, "SignalName", index);
				}
				// Rejects text the dotted input mask lets through but IPAddress cannot parse, such
				// as an octet above 255.
				if (!System.Net.IPAddress.TryParse(data.IPAddress, out var _))
				{
					throw new InadequateInputGridException(MessageID.ES218, Grid, "IPAddress", r.Index);
				}
			});
		}

		private void InitializeDropDownList()
		{
			Grid.SetAllValueListHeight();
			Grid.SetValueListType<IOFunctions>("IOFunction");
			Grid.SetValueListType<ControlObjectTypes>("ObjectType");
			Grid.SetValueListType<SignalLogics>("SignalLogic");
			// GeneralSignal uses the same SignalLogics choices as SignalLogic.
			Grid.SetValueListType<SignalLogics>("GeneralSignal");
		}

		public void UpdateDataSource()
		{
			TryBeginUpdate(delegate
			{
				// Rebuilds every view model from the settings, then applies per-row enable rules,
				// since each row's ObjectType list depends on its IOFunction.
				Grid.SetDataSource((from x in Settings.ControlCommunicationSetting.Links
					select new ControlLinkViewModel(x, Settings)).ToArray());
				Grid.GetDataRows().Iterate(delegate(UltraGridRow r)
				{
					UpdateEnabledCell(r);
				});
			});
		}

		private void AddButton_Click()
		{
			try
			{
				if (MaxSettings <= Settings.ControlCommunicationSetting.Links.Count)
				{
					// The message names the hosting tab page when the control sits in one,
					// otherwise the IP address column caption.
					throw new System.ApplicationException(GetMessage(MessageID.AI276, (Parent is Infragistics.Win.UltraWinTabControl.UltraTabPageControl) ? Parent.Text : Grid.GetColumn("IPAddress").Header.Caption));
				}
				TryBeginUpdate(delegate
				{
					ControlLinkEntity controlLinkEntity = new ControlLinkEntity
					{
						No = SourceItems.Length + 1,
						SignalLogic = SignalLogics.Positive,
						GeneralSignal = SignalLogics.Positive
					};
					Settings.ControlCommunicationSetting.Links.Add(controlLinkEntity);
					// SourceItems does not yet include the new link. Among rows whose ServerNo
					// equals SignalNo, the highest ServerNo plus one is used; with none, the new
					// No is used. Example: (1,1), (2,2), (2,5) gives 3, and an empty grid gives 1.
					int num = SourceItems.Where((ControlLinkViewModel s) => s.ServerNo == s.SignalNo).MaxOrDefault((ControlLinkViewModel x) => x.ServerNo + 1, controlLinkEntity.No);
					// Applies WithInUpper with MaxSettings so the number stays inside the column's
					// 1..128 range.
					num = num.WithInUpper(MaxSettings);
					controlLinkEntity.ServerNo = num;
					controlLinkEntity.SignalNo = num;
					// Appends to the existing array instead of rebuilding, so the other rows keep
					// their view models.
					ControlLinkViewModel[] dataSource = SourceItems.Concat(new ControlLinkViewModel[1] { new ControlLinkViewModel(controlLinkEntity, Settings) }).ToArray();
					Grid.SetDataSource(dataSource);
					OnEdited(new System.EventArgs());
				});
			}
			catch (System.ApplicationException ex)
			{
				ShowApplicationException(ex);
			}
			catch (System.Exception ex2)
			{
				ShowException(ex2);
			}
		}

		private void DeleteButton_Click()
		{
			try
			{
				if (HasSelectedRow && ShowConfirmMessage(MessageID.EI286, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK)
				{
					TryBeginUpdate(delegate
					{
						ControlLinkViewModel[] array = (from r in Grid.GetSelectedRows()
							select SourceItems[r.Index]).ToArray();
						// Asks once if any selected link is still referenced; declining throws
						// OperationCanceledException, which the empty catch below swallows.
						ValidateRemove(array);
						array.Iterate(delegate(ControlLinkViewModel v)
						{
							Settings.ControlCommunicationSetting.Links.Remove(v.GetSetting());
						});
						// Removes the deleted view models by reference.
						ControlLinkViewModel[] dataSource = (from x in SourceItems
							where !array.Any((ControlLinkViewModel r) => r == x)
							select x).ToArray();
						// Runs after the entities left Links, so the renumbering closes the gaps
						// they left.
						UpdateLinkNo();
						Grid.SetDataSource(dataSource);
						OnControlIndoorCategoryChanged();
						OnEdited(new System.EventArgs());
					});
				}
			}
			catch (System.OperationCanceledException)
			{
			}
			catch (System.Exception ex)
			{
				ShowException(ex);
			}
		}

		private void ValidateRemove(ControlLinkViewModel current)
		{
			ValidateRemove(new ControlLinkViewModel[1] { current });
		}

		private void ValidateRemove(ControlLinkViewModel[] currents)
		{
			(from x in currents
				where ExistUsageIoFunctionSetting(x)
				select x).FirstOrDefault().ExistAction(delegate
			{
				if (ShowConfirmMessage(MessageID.WI201, System.Windows.Forms.MessageBoxIcon.Question) != System.Windows.Forms.DialogResult.OK)
				{
					throw new System.OperationCanceledException();
				}
			});
		}
		
		/// <summary>
		/// The link's IO function selects the matching indoor input list, with any other function
		/// using General. The link counts as in use when an input of type ControlLink has this
		/// link's No and a Level above 0. None is never in use.
		/// </summary>
		private bool ExistUsageIoFunctionSetting(ControlLinkViewModel current)
		{
			if (current.IOFunction == IOFunctions.None)
			{
				return false;
			}
			int changeLinkNo = current.No;
			return (from s in Settings.GetIndoors()
				select current.IOFunction switch
				{
					IOFunctions.FireAlarm => s.ControlLink.FireAlarm,
					IOFunctions.Demand => s.ControlLink.Demand,
					IOFunctions.PowerOutage => s.ControlLink.PowerOutage,
					IOFunctions.Security => s.ControlLink.Security,
					IOFunctions.PrivatePowerGeneration => s.ControlLink.PrivatePowerGeneration,
					_ => s.ControlLink.General,
				}).Any((ControlInputCollection list) => list.Any((ControlInputEntity item) => item.InputType == ControlInputTypes.ControlLink && item.LinkNo == changeLinkNo && item.Level > 0));
		}

		private void UpdateLinkNo()
		{
			// Each link gets No = position + 1 and the old-to-new map is kept. Example: after
			// deleting link 2 of 1..4, old numbers 1, 3, 4 become 1, 2, 3. No values must be
			// unique or ToDictionary throws.
			var changeNos = Settings.ControlCommunicationSetting.Links.Select(delegate(ControlLinkEntity s, int i)
				{
					int no = s.No;
					s.No = i + 1;
					return (Old: no, New: s.No);
				}).ToDictionary(x => x.Old, x => x.New);
			void action(ControlInputCollection links)
			{
				links.Where((ControlInputEntity s) => s.InputType == ControlInputTypes.ControlLink).Iterate(delegate(ControlInputEntity s)
				{
					// Inputs pointing at a number no longer in Links, such as the deleted 2 above,
					// get LinkNo -1.
					s.LinkNo = (changeNos.ContainsKey(s.LinkNo) ? changeNos[s.LinkNo] : (-1));
				});
				// Re-sorts each list because its link numbers changed.
				links.Sort();
			}
			Settings.GetIndoors().Iterate(delegate(IndoorSetting s)
			{
				action(s.ControlLink.Demand);
				action(s.ControlLink.FireAlarm);
				action(s.ControlLink.PowerOutage);
				action(s.ControlLink.Security);
				action(s.ControlLink.PrivatePowerGeneration);
				action(s.ControlLink.General);
			});
		}

		private void UpdateEnabledCell(UltraGridRow row)
		{
			var controlLink = SourceItems[row.Index];
			// GeneralSignal is editable only for the General function; otherwise it is reset to
			// Positive.
			var enabled = controlLink.IOFunction == IOFunctions.General;
			row.Cells["GeneralSignal"].SetEnabled(enabled);
			if (!enabled)
			{
				controlLink.GeneralSignal = SignalLogics.Positive;
			}
			if (!(Grid.GetColumn("ObjectType").ValueList is ValueList base_ValueList))
			{
				return;
			}
			// Each row gets its own copy, so filtering does not change the column's list or the
			// lists of other rows.
			ValueList valueList = base_ValueList.Clone();
			// Copies ItemHeight so the row's list keeps the height set up by
			// SetAllValueListHeight.
			valueList.ItemHeight = base_ValueList.ItemHeight;
			var source = new ValueListItem[0];
			if (controlLink.IOFunction == IOFunctions.Demand)
			{
				// Demand keeps only MI and forces it.
				source = valueList.ValueListItems.OfType<ValueListItem>().Where((ValueListItem v) => ControlObjectTypes.MI != (ControlObjectTypes)v.DataValue).ToArray();
				controlLink.ObjectType = ControlObjectTypes.MI;
			}
			else
			{
				// Other functions drop MI; a row left on MI falls back to a new entity's default
				// ObjectType.
				source = valueList.ValueListItems.OfType<ValueListItem>().Where((ValueListItem v) => ControlObjectTypes.MI == (ControlObjectTypes)v.DataValue).ToArray();
				if (controlLink.ObjectType == ControlObjectTypes.MI)
				{
					controlLink.ObjectType = new ControlLinkEntity().ObjectType;
				}
			}
			source.Iterate(delegate(ValueListItem r)
			{
				valueList.ValueListItems.Remove(r);
			});
			UltraGridCell ultraGridCell = row.Cells["ObjectType"];
			ultraGridCell.ValueList = valueList;
			// With a single remaining choice, as for Demand, the cell is disabled.
			ultraGridCell.SetEnabled(valueList.ValueListItems.Count > 1);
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
		/// Designer layout: columns split into a device group and an input group. DeviceObjectNo
		/// and ObjectNo accept 0..4194303. Grid-level AllowDelete is off, so rows are removed only
		/// through the delete button.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlLinkEntity", -1);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ServerNo", -1, null, 27159494, 0, 0);
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SignalNo", -1, null, 27159494, 1, 0);
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceObjectNo", -1, null, 27159494, 2, 0);
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IPAddress", -1, null, 27159494, 3, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PortNo", -1, null, 27159494, 4, 0);
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IOFunction", -1, null, 27159495, 1, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ObjectType", -1, null, 27159495, 2, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ObjectNo", -1, null, 27159495, 3, 0);
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SignalLogic", -1, null, 27159495, 4, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SignalName", -1, null, 27159495, 0, 0);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("GeneralSignal", -1, null, 27159495, 5, 0);
			Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_LinkDevice", 27159494);
			Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_LinkInput", 27159495);
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			ControlLinkGrid = new BasicGrid();
			ControlLinkEntityBindingSource = new System.Windows.Forms.BindingSource(components);
			ControlLinkRightPanel = new System.Windows.Forms.Panel();
			ControlLinkDeleteButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
			ControlLinkAddButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
			((System.ComponentModel.ISupportInitialize)ControlLinkGrid).BeginInit();
			((System.ComponentModel.ISupportInitialize)ControlLinkEntityBindingSource).BeginInit();
			ControlLinkRightPanel.SuspendLayout();
			SuspendLayout();
			ControlLinkGrid.DataSource = ControlLinkEntityBindingSource;
			appearance.BackColor = System.Drawing.SystemColors.AppWorkspace;
			ControlLinkGrid.DisplayLayout.Appearance = appearance;
			ultraGridColumn.Header.Editor = null;
			ultraGridColumn.Header.VisiblePosition = 0;
			ultraGridColumn.Hidden = true;
			appearance2.TextHAlignAsString = "Right";
			ultraGridColumn2.CellAppearance = appearance2;
			ultraGridColumn2.MaskInput = "nnn";
			ultraGridColumn2.MaxValue = 128;
			ultraGridColumn2.MinValue = 1;
			ultraGridColumn2.MinWidth = 50;
			ultraGridColumn2.PromptChar = ' ';
			ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
			ultraGridColumn2.Width = 80;
			appearance3.TextHAlignAsString = "Right";
			ultraGridColumn3.CellAppearance = appearance3;
			ultraGridColumn3.MaskInput = "nnn";
			ultraGridColumn3.MaxValue = 128;
			ultraGridColumn3.MinValue = 1;
			ultraGridColumn3.MinWidth = 50;
			ultraGridColumn3.PromptChar = ' ';
			ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
			ultraGridColumn3.Width = 50;
			appearance4.TextHAlignAsString = "Right";
			ultraGridColumn4.CellAppearance = appearance4;
			ultraGridColumn4.MaskInput = "nnnnnnn";
			ultraGridColumn4.MaxValue = 4194303;
			ultraGridColumn4.MinValue = 0;
			ultraGridColumn4.MinWidth = 50;
			ultraGridColumn4.PromptChar = ' ';
			ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
			ultraGridColumn4.Width = 130;
			ultraGridColumn5.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
			ultraGridColumn5.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
			ultraGridColumn5.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
			ultraGridColumn5.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
			ultraGridColumn5.MinWidth = 50;
			ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
			ultraGridColumn5.Width = 110;
			appearance5.TextHAlignAsString = "Left";
			ultraGridColumn6.CellAppearance = appearance5;
			ultraGridColumn6.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridColumn6.MaskInput = "nnnnn";
			ultraGridColumn6.MinWidth = 50;
			ultraGridColumn6.PromptChar = ' ';
			ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDown;
			ultraGridColumn6.Width = 70;
			ultraGridColumn7.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridColumn7.MinWidth = 50;
			ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn7.Width = 80;
			ultraGridColumn8.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridColumn8.MinWidth = 50;
			ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn8.Width = 80;
			appearance6.TextHAlignAsString = "Right";
			ultraGridColumn9.CellAppearance = appearance6;
			ultraGridColumn9.MaskInput = "nnnnnnn";
			ultraGridColumn9.MaxValue = 4194303;
			ultraGridColumn9.MinValue = 0;
			ultraGridColumn9.MinWidth = 50;
			ultraGridColumn9.PromptChar = ' ';
			ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
			ultraGridColumn9.Width = 90;
			ultraGridColumn10.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridColumn10.MinWidth = 50;
			ultraGridColumn10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn10.Width = 80;
			ultraGridColumn11.MaxLength = 100;
			ultraGridColumn11.MinWidth = 50;
			ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
			ultraGridColumn11.Width = 100;
			ultraGridColumn12.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridColumn12.MinWidth = 50;
			ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn12.Width = 140;
			ultraGridBand.Columns.AddRange(new object[12]
			{
				ultraGridColumn,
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
				ultraGridColumn12
			});
			ultraGridGroup.Key = "Group_LinkDevice";
			ultraGridGroup2.Key = "Group_LinkInput";
			ultraGridBand.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[2] { ultraGridGroup, ultraGridGroup2 });
			ultraGridBand.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
			ultraGridBand.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing;
			ultraGridBand.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
			appearance7.TextHAlignAsString = "Center";
			appearance7.TextVAlignAsString = "Middle";
			ultraGridBand.Override.RowSelectorAppearance = appearance7;
			ultraGridBand.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
			ultraGridBand.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
			ultraGridBand.Override.RowSelectorWidth = 30;
			ControlLinkGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand);
			ControlLinkGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			ControlLinkGrid.DisplayLayout.MaxColScrollRegions = 1;
			ControlLinkGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance8.AlphaLevel = 240;
			appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			ControlLinkGrid.DisplayLayout.Override.ActiveCellAppearance = appearance8;
			ControlLinkGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
			ControlLinkGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
			ControlLinkGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
			ControlLinkGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
			ControlLinkGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			appearance9.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			ControlLinkGrid.DisplayLayout.Override.CellAppearance = appearance9;
			ControlLinkGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
			ControlLinkGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
			ControlLinkGrid.DisplayLayout.Override.MaxSelectedCells = 0;
			ControlLinkGrid.DisplayLayout.Override.MinRowHeight = 22;
			ControlLinkGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Free;
			ControlLinkGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowBordersOnly;
			ControlLinkGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
			ControlLinkGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Resources.RowSelectorBlankImage;
			ControlLinkGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Resources.RowSelectorBlankImage;
			ControlLinkGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Resources.RowSelectorBlankImage;
			ControlLinkGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			ControlLinkGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			ControlLinkGrid.DisplayLayout.UseFixedHeaders = true;
			ControlLinkGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			ControlLinkGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			ControlLinkGrid.Font = new System.Drawing.Font("Tahoma", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 128);
			ControlLinkGrid.Location = new System.Drawing.Point(0, 0);
			ControlLinkGrid.Name = "ControlLinkGrid";
			ControlLinkGrid.SheetKey = null;
			ControlLinkGrid.Size = new System.Drawing.Size(570, 245);
			ControlLinkGrid.TabIndex = 0;
			ControlLinkGrid.Text = "c_link";
			ControlLinkGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
			ControlLinkGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			ControlLinkEntityBindingSource.DataSource = typeof(Midarel.Entity.ControlLinkEntity);
			ControlLinkRightPanel.Controls.Add(ControlLinkDeleteButton);
			ControlLinkRightPanel.Controls.Add(ControlLinkAddButton);
			ControlLinkRightPanel.Dock = System.Windows.Forms.DockStyle.Right;
			ControlLinkRightPanel.Location = new System.Drawing.Point(570, 0);
			ControlLinkRightPanel.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
			ControlLinkRightPanel.Name = "ControlLinkRightPanel";
			ControlLinkRightPanel.Size = new System.Drawing.Size(80, 245);
			ControlLinkRightPanel.TabIndex = 3;
			ControlLinkDeleteButton.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			ControlLinkDeleteButton.Location = new System.Drawing.Point(5, 37);
			ControlLinkDeleteButton.Name = "ControlLinkDeleteButton";
			ControlLinkDeleteButton.Size = new System.Drawing.Size(75, 23);
			ControlLinkDeleteButton.TabIndex = 4;
			ControlLinkDeleteButton.Text = "delete";
			ControlLinkDeleteButton.UseVisualStyleBackColor = true;
			ControlLinkAddButton.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			ControlLinkAddButton.Location = new System.Drawing.Point(5, 0);
			ControlLinkAddButton.Name = "ControlLinkAddButton";
			ControlLinkAddButton.Size = new System.Drawing.Size(75, 23);
			ControlLinkAddButton.TabIndex = 3;
			ControlLinkAddButton.Text = "add";
			ControlLinkAddButton.UseVisualStyleBackColor = true;
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			Controls.Add(ControlLinkGrid);
			Controls.Add(ControlLinkRightPanel);
			Name = "ControlLinkGridView";
			Size = new System.Drawing.Size(650, 245);
			((System.ComponentModel.ISupportInitialize)ControlLinkGrid).EndInit();
			((System.ComponentModel.ISupportInitialize)ControlLinkEntityBindingSource).EndInit();
			ControlLinkRightPanel.ResumeLayout(false);
			ResumeLayout(false);
		}
	}
}
