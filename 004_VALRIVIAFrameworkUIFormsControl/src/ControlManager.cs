/*
 * Copies localized display data between Windows Forms controls and a ResourceCollection in both
 * directions: Load applies stored entries to each mapped control, and Save clears the collection
 * and rebuilds it from the controls' current state. Entries are keyed by the containing form's
 * name and the control or item name, with extra column and row keys for ListView headers and
 * cells. Menus and tool strips are walked item by item through the private Get/Set helpers. Grid
 * controls are handed by reflection to a separately created add-on object that is given the same
 * resource collection. Load does nothing until Resource is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;
using VALRIVIA.Framework.Globalization.Localizer;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ローカライズ情報定義に基づいて、コントロールの表示内容を設定・保存するクラスです。
	/// </summary>
	public class ControlManager
	{
		#region メンバ

		/// <summary>
		/// Mappings enumerated by Load and Save; only each mapping's Control is used here, and
		/// mappings whose Control is null are skipped.
		/// </summary>
		private ControlMappingCollection _controls;
		/// <summary>
		/// Kept sorted: the Resource setter calls Sort on every non-null assignment.
		/// </summary>
		private ResourceCollection _resource;
		/// <summary>
		/// Add-on object created by reflection in the constructor; grid controls are passed to its
		/// Load and Save methods, and it stays null when no attempt yields an instance.
		/// </summary>
		private object _instance;

		#endregion

		#region プロパティ

		/// <summary>
		/// 管理するコントロールを取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。")]
		public ControlMappingCollection Controls
		{
			get { return _controls; }
			set { _controls = value; }
		}

		/// <summary>
		/// リソースを取得または設定します。
		/// </summary>
		public ResourceCollection Resource
		{
			get { return _resource; }
			set
			{
				// Stored first so that Sort and the forwarding below act on the new collection; a
				// null value is stored and forwarded without sorting.
				_resource = value;
				if (_resource != null)
					_resource.Sort();

				// _instanceにリソースを渡します。
				if (_instance != null)
				{
					// Sets the add-on's own Resource property by reflection so that grids and
					// ordinary controls read and write the same collection.
					_instance.GetType().GetProperty("Resource").SetValue(_instance, value, null);
				}
			}
		}

		#endregion

		#region コンストラクタ

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public ControlManager() : this(null)
		{
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="controls">管理するコントロールのコレクション</param>
		public ControlManager(ControlMappingCollection controls) : this(controls, null)
		{
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public ControlManager(ControlMappingCollection controls, ResourceCollection resource)
		{
			_controls = controls;
			// Goes through the setter so the collection is sorted, but _instance is still null
			// here, so nothing is forwarded; the add-on gets the resource as its constructor
			// argument instead.
			Resource = resource;

			// Elタベル
			if (_instance == null)
			{
				// The creation attempts run in order and each one runs only while _instance is
				// still null, so the first attempt that returns an instance wins and the rest are
				// skipped.
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle", "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { Resource });
			}
			if (_instance == null)
			{
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle.v41", "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { Resource });
			}

			// NetAdvantage
			if (_instance == null)
			{
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.1", "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { Resource });
			}
			if (_instance == null)
			{
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.2", "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { Resource });
			}
			if (_instance == null)
			{
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v18.1", "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { Resource });
			}
		}

		#endregion

		#region 公開メソッド

		/// <summary>
		/// リソースの内容をコントロールに反映します。
		/// </summary>
		public void Load()
		{
			// Without a resource collection there is nothing to look up, so no control is changed.
			if (Resource == null) return;

			// Names of controls whose context menu has already been applied, so that a shared name
			// applies its menu only once per Load.
			List<string> nameList = new List<string>();

			foreach (ControlMapping item in Controls)
			{
				System.Windows.Forms.Control ctrl = item.Control;
				if (ctrl != null)
				{
					// Grids are recognized by type name through ReflectionUtils.IsInherited, so
					// these grid types are never named as types in this code.
					if (ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelle.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
					{
						if (_instance != null)
						{
							// The add-on's public Load method takes the grids of its own kind; a grid of another
							// kind (an UltraGrid beside the ElTabelle add-on) is skipped.
							_instance.GetType().GetMethod("Load", new[] { ctrl.GetType() })?.Invoke(_instance, new object[] { ctrl });
						}
					}
					else if (ctrl is MenuStrip)
					{
						// MenuStrip is tested before ToolStrip because a MenuStrip is also a
						// ToolStrip; in the other order, menus would go to SetToolEntity.
						var menu = (MenuStrip)ctrl;
						// Menu entries are keyed by the name of the form found by FindForm, not by
						// the MenuStrip's own name.
						SetMenuEntity(ctrl.FindForm(), menu.Items);
					}
					else if (ctrl.ContextMenuStrip != null && !nameList.Contains(ctrl.Name))
					{
						// Only the first else-if that matches runs: a control that takes this
						// branch has only its context menu applied in this pass, not its own Text
						// or state.
						var menu = ctrl.ContextMenuStrip;
						SetMenuEntity(ctrl.FindForm(), menu.Items);
						nameList.Add(ctrl.Name);
					}
					else if (ctrl is ToolStrip)
					{
						var tool = (ToolStrip)ctrl;
						SetToolEntity(ctrl.FindForm(), tool.Items);
					}
					else if (ctrl is ComboBox)
					{
						// ComboBox entries carry a list of items; an entry without Items leaves
						// the box untouched, including its Enabled and Visible state.
						var entity = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name));
						var cmb = (ComboBox)ctrl;

						if (entity != null && entity.Items != null)
						{
							// Binds the resource items: each item's Value becomes the selected
							// value and its Content is the text shown.
							cmb.DataSource = entity.Items;
							cmb.ValueMember = "Value";
							cmb.DisplayMember = "Content";
							if (entity.Enabled.HasValue) cmb.Enabled = entity.Enabled.Value;
							if (entity.Visible.HasValue) cmb.Visible = entity.Visible.Value;
						}
					}
					else if (ctrl is ListBox)
					{
						var entity = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name));
						var lst = (ListBox)ctrl;

						if (entity != null && entity.Items != null)
						{
							lst.DataSource = entity.Items;
							lst.ValueMember = "Value";
							lst.DisplayMember = "Content";
							if (entity.Enabled.HasValue) lst.Enabled = entity.Enabled.Value;
							if (entity.Visible.HasValue) lst.Visible = entity.Visible.Value;
						}
					}
					else if (ctrl is ListView)
					{
						var lst = (ListView)ctrl;
						// The ListView itself takes the same Text, tooltip, Enabled and Visible
						// handling as an ordinary control; its headers and cells are keyed
						// separately below.
						var entity = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name));

						if (entity != null)
						{
							if (entity.Text != null)
								ctrl.Text = entity.Text;
							if (entity.ToolTipText != null)
							{
								// A new ToolTip component is created for this control on each Load
								// that finds tooltip text.
								var tooltip = new ToolTip();
								tooltip.SetToolTip(ctrl, entity.ToolTipText);
							}
							if (entity.Enabled.HasValue)
								ctrl.Enabled = entity.Enabled.Value;
							if (entity.Visible.HasValue) ctrl.Visible = entity.Visible.Value;
						}

						for (int i = 0; i <= lst.Columns.Count - 1; i++)
						{
							// Header keys put an H prefix on the column index and leave the row
							// empty; for example, header 2 is looked up as Column "H2", Row "".
							var entity1 = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name, string.Format("H{0}", i), string.Empty));
							if (entity1 != null)
							{
								lst.Columns[i].Text = entity1.Text;
							}
						}
						for (int row = 0; row <= lst.Items.Count - 1; row++)
						{
							for (int column = 0; column <= lst.Items[row].SubItems.Count - 1; column++)
							{
								// Cell keys use plain numbers; for example, row 1, sub-item 0 is
								// looked up as Column "0", Row "1". Sub-item 0 is the item's own
								// text.
								var entity2 = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name, string.Format("{0}", column), string.Format("{0}", row)));
								if (entity2 != null)
								{
									lst.Items[row].SubItems[column].Text = entity2.Text;
								}
							}
						}
					}
					else
					{
						var entity = Resource.GetResourceEntity(new ResourceEntity(ctrl.FindForm().Name, ctrl.Name));
						if (entity != null)
						{
							if (entity.Text != null)
								ctrl.Text = entity.Text;
							if (entity.ToolTipText != null)
							{
								var tooltip = new ToolTip();
								tooltip.SetToolTip(ctrl, entity.ToolTipText);
							}
							if (entity.Enabled.HasValue)
								ctrl.Enabled = entity.Enabled.Value;
							if (entity.Visible.HasValue) ctrl.Visible = entity.Visible.Value;
						}
					}
				}
			}
		}

		/// <summary>
		/// コントロールの内容をリソースに保存します。
		/// </summary>
		public void Save()
		{
			// Emptied first so that the collection holds only what this pass writes.
			Resource.Clear();

			// As in Load, a context menu is stored once per control name.
			List<string> nameList = new List<string>();

			foreach (ControlMapping item in Controls)
			{
				System.Windows.Forms.Control ctrl = item.Control;
				if (ctrl != null)
				{
					//グリッドコントロールかどうかを判別

					if (ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelle.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
					{
						if (_instance != null)
						{
							// Same dispatch as Load: the add-on's Save overload for this grid type
							// writes the grid's entries.
							_instance.GetType().GetMethod("Save", new[] { ctrl.GetType() })?.Invoke(_instance, new object[] { ctrl });
						}
					}
					else if (ctrl is MenuStrip)
					{
						var menu = (MenuStrip)ctrl;
						// Menu items are stored under the form's name through GetMenuEntity,
						// mirroring SetMenuEntity.
						GetMenuEntity(ctrl.FindForm(), menu.Items);
					}
					else if (ctrl.ContextMenuStrip != null && !nameList.Contains(ctrl.Name))
					{
						var menu = ctrl.ContextMenuStrip;
						GetMenuEntity(ctrl.FindForm(), menu.Items);
						// As in Load, a context menu is stored once per control name.
						nameList.Add(ctrl.Name);
					}
					else if (ctrl is ToolStrip)
					{
						var tool = (ToolStrip)ctrl;
						GetToolEntity(ctrl.FindForm(), tool.Items);
					}
					else if (ctrl is ComboBox)
					{
						var entity = new ResourceEntity()
						{
							Window = ctrl.FindForm().Name,
							Control = ctrl.Name,
							Text = ctrl.Text
						};
						var items = new List<ResourceItem>();
						var cmb = (ComboBox)ctrl;

						// When the list is bound to a List<ResourceItem>, as Load binds it, each
						// item is copied with its Content, Description and Value; any other items
						// are wrapped one by one with the single-argument ResourceItem
						// constructor.
						if (cmb.DataSource != null && cmb.DataSource is List<ResourceItem>)
						{
							foreach (ResourceItem item1 in cmb.Items)
							{
								items.Add(new ResourceItem(item1.Content, item1.Description, item1.Value));
							}
						}
						else
						{
							foreach (object item1 in cmb.Items)
							{
								items.Add(new ResourceItem(item1));
							}
						}
						entity.Items.AddRange(items);
						// Text saved for a ComboBox or ListBox is the control's current Text,
						// which for a ComboBox is the shown selection.
						Resource.Add(entity);
					}
					else if (ctrl is ListBox)
					{
						var entity = new ResourceEntity()
						{
							Window = ctrl.FindForm().Name,
							Control = ctrl.Name,
							Text = ctrl.Text
						};
						var items = new List<ResourceItem>();
						var lst = (ListBox)ctrl;

						if (lst.DataSource != null && lst.DataSource is List<ResourceItem>)
						{
							foreach (ResourceItem item1 in lst.Items)
							{
								items.Add(new ResourceItem(item1.Content, item1.Description, item1.Value));
							}
						}
						else
						{
							foreach (object item1 in lst.Items)
							{
								items.Add(new ResourceItem(item1));
							}
						}
						entity.Items.AddRange(items);
						Resource.Add(entity);
					}
					else if (ctrl is ListView)
					{
						var lst = (ListView)ctrl;
						for (int i = 0; i <= lst.Columns.Count - 1; i++)
						{
							string text = lst.Columns[i].Text;
							// Empty header texts are not stored, so a later Load finds no entry
							// and leaves those headers unchanged.
							if (!string.IsNullOrEmpty(text))
							{
								var entity = new ResourceEntity()
								{
									Window = ctrl.FindForm().Name,
									Control = ctrl.Name,
									Column = string.Format("H{0}", i),
									Text = text
								};
								Resource.Add(entity);
							}
						}
						for (int i = 0; i <= lst.Items.Count - 1; i++)
						{
							for (int j = 0; j <= lst.Items[i].SubItems.Count - 1; j++)
							{
								string text = lst.Items[i].SubItems[j].Text;
								// Cells are stored with the same column and row keys that Load
								// reads, and only when their text is not empty.
								if (!string.IsNullOrEmpty(text))
								{
									var entity = new ResourceEntity();
									entity.Window = ctrl.FindForm().Name;
									entity.Control = ctrl.Name;
									entity.Column = string.Format("{0}", j);
									entity.Row = string.Format("{0}", i);
									entity.Text = text;
									Resource.Add(entity);
								}
							}
						}
					}
					else
					{
						// Any exception while building or adding the entry, for example a
						// NullReferenceException when FindForm() returns null for a control not on
						// a form, is written to the trace, and the loop moves on to the next
						// control.
						try
						{
							var entity = new ResourceEntity()
							{
								Window = ctrl.FindForm().Name,
								Control = ctrl.Name,
								Text = ctrl.Text
							};
							Resource.Add(entity);
						}
						catch (Exception ex)
						{
							System.Diagnostics.Trace.TraceError(ex.ToString());
						}
					}
				}
			}
		}

		/// <summary>
		/// Records every ToolStripMenuItem in the collection, including nested drop-down items;
		/// other item kinds in a menu are not stored. Text is stored only when it is not empty,
		/// while Enabled and Visible are always recorded.
		/// </summary>
		void GetMenuEntity(System.Windows.Forms.Control window, ToolStripItemCollection collection)
		{
			foreach (ToolStripItem item in collection)
			{
				if (item is ToolStripMenuItem)
				{
					var item1 = (ToolStripMenuItem)item;
					var entity = new ResourceEntity()
					{
						Window = window.Name,
						Control = item1.Name,
					};
					if (!string.IsNullOrEmpty(item1.Text))
					{
						entity.Text = item1.Text;
					}
					entity.Enabled = item1.Enabled;
					entity.Visible = item1.Visible;
					Resource.Add(entity);

					// 子メニュー
					if (item1.DropDownItems.Count > 0)
					{
						// Depth-first: a parent's entry is added before the entries of its
						// drop-down items.
						this.GetMenuEntity(window, item1.DropDownItems);
					}
				}
			}
		}
		/// <summary>
		/// Applies entries to menu items by type. Combo boxes get bound items, text boxes also get
		/// MaxLength, separators get only Enabled and Visible, and menu items get Text and then
		/// recurse into their drop-downs.
		/// </summary>
		void SetMenuEntity(System.Windows.Forms.Control window, ToolStripItemCollection collection)
		{
			foreach (ToolStripItem item in collection)
			{
				if (item is ToolStripComboBox)
				{
					var item1 = (ToolStripComboBox)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null && entity.Items != null)
					{
						// The hosted ComboBox is given the form's BindingContext before DataSource
						// is set, so the data binding has a context to resolve against.
						item1.ComboBox.BindingContext = window.BindingContext;
						item1.ComboBox.DataSource = entity.Items;
						item1.ComboBox.ValueMember = "Value";
						item1.ComboBox.DisplayMember = "Content";
						if (entity.Enabled.HasValue) item1.ComboBox.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.ComboBox.Visible = entity.Visible.Value;
					}
				}
				else if (item is ToolStripTextBox)
				{
					var item1 = (ToolStripTextBox)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;
						if (entity.MaxLength.HasValue) item1.MaxLength = entity.MaxLength.Value;
					}
				}
				else if (item is ToolStripSeparator)
				{
					var item1 = (ToolStripSeparator)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;
					}
				}
				else if (item is ToolStripMenuItem)
				{
					var item1 = (ToolStripMenuItem)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						// Unlike the other branches, Text is assigned whenever an entry exists,
						// without checking it for null first.
						item1.Text = entity.Text;
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;
					}
					// Recursion into drop-down items happens whether or not this item had an
					// entry.
					if (item1.DropDownItems.Count > 0)
					{
						this.SetMenuEntity(window, item1.DropDownItems);
					}
				}
			}
		}

		/// <summary>
		/// Stores every non-null tool strip item as a flat list, whatever its type; it does not
		/// recurse into drop-down items. Text and ToolTipText are stored only when not empty, while
		/// Enabled and Visible are always stored.
		/// </summary>
		void GetToolEntity(System.Windows.Forms.Control window, ToolStripItemCollection collection)
		{
			foreach (ToolStripItem item in collection)
			{
				if (item != null)
				{
					var item1 = item;

					var entity = new ResourceEntity();
					entity.Window = window.Name;
					entity.Control = item1.Name;

					if (!string.IsNullOrEmpty(item1.Text))
					{
						entity.Text = item1.Text;
					}
					if (!string.IsNullOrEmpty(item1.ToolTipText))
					{
						entity.ToolTipText = item1.ToolTipText;
					}
					entity.Enabled = item1.Enabled;
					entity.Visible = item1.Visible;
					Resource.Add(entity);
				}
			}
		}

		/// <summary>
		/// リソースの内容をツールバーの項目に反映します。
		/// </summary>
		/// <param name="window">項目を含むウィンドウ</param>
		/// <param name="collection">項目のコレクション</param>
		private void SetToolEntity(System.Windows.Forms.Control window, ToolStripItemCollection collection)
		{
			// Branch order matters: combo boxes, split buttons and separators are matched before
			// the general ToolStripItem case at the end.
			foreach (ToolStripItem item in collection)
			{
				if (item is ToolStripComboBox)
				{
					var item1 = (ToolStripComboBox)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null && entity.Items != null)
					{
						item1.ComboBox.BindingContext = window.BindingContext;
						item1.ComboBox.DataSource = entity.Items;
						item1.ComboBox.ValueMember = "Value";
						item1.ComboBox.DisplayMember = "Content";
						if (entity.Enabled.HasValue) item1.ComboBox.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.ComboBox.Visible = entity.Visible.Value;
					}
				}
				else if (item is ToolStripSplitButton)
				{
					var item1 = (ToolStripSplitButton)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						if (entity.Text != null)
							item1.Text = entity.Text;
						if (entity.ToolTipText != null)
						{
							item1.ToolTipText = entity.ToolTipText;
							// With AutoToolTip on, the item's Text is replaced by the tooltip
							// text, overriding any Text set just above.
							if (item1.AutoToolTip)
								item1.Text = item1.ToolTipText;
						}
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;

						// Drop-down items of a split button are processed only when the split
						// button itself has an entry.
						if (item1.DropDownItems.Count != 0) SetToolEntity(window, item1.DropDownItems);
					}
				}
				else if (item is ToolStripSeparator)
				{
					var item1 = (ToolStripSeparator)item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;
					}
				}
				else if (item != null)
				{
					// Every other item type, such as ordinary buttons, labels and drop-down
					// buttons, gets Text, tooltip, Enabled and Visible but no recursion into its
					// drop-down items.
					var item1 = item;
					var entity = Resource.GetResourceEntity(new ResourceEntity(window.Name, item1.Name));
					if (entity != null)
					{
						if (entity.Text != null)
							item1.Text = entity.Text;
						if (entity.ToolTipText != null)
						{
							item1.ToolTipText = entity.ToolTipText;
							if (item1.AutoToolTip)
								item1.Text = item1.ToolTipText;
						}
						if (entity.Enabled.HasValue) item1.Enabled = entity.Enabled.Value;
						if (entity.Visible.HasValue) item1.Visible = entity.Visible.Value;
					}
				}
			}
		}

		#endregion
	}
}
