/*
 * Copies localized resource entries onto a spreadsheet-style sheet control and reads them back.
 * Each entry is keyed by form name, control name, a column key and a row key. An "H" prefix marks
 * header coordinates and "*" stands for a whole column or row. Load looks up entries for the
 * control itself, its corner, column and row headers, each column, each row and each cell, and
 * pushes text, enabled and visible flags, lengths and list items into the matching editors. Save
 * walks the same grid with the same keys, builds entries from the current editors and cell values,
 * and adds them to the shared ResourceCollection.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Globalization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	using ElTabelleEditors = GrapeCity.Win.ElTabelleSheet.Editors;
	using ElTabelleSheet = GrapeCity.Win.ElTabelleSheet.Sheet;

	using VALRIVIA.Framework.Collections;
	using VALRIVIA.Framework.Globalization.Localizer;

	/// <summary>
	/// Klasse zur Verwaltung von ElTabelleSheet-Controls
	/// </summary>
	internal class ControlManager
	{
		/// <summary>
		/// Collection behind every lookup and every Save. It may be null: Load and the resize
		/// handlers then return without doing anything, while Save needs it to be set.
		/// </summary>
		private ResourceCollection _resource;

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="ControlManager"/>-Klasse
		/// </summary>
		/// <param name="resource">"Resource"-Objekt</param>
		public ControlManager(ResourceCollection resource)
		{
			// May be null. The parameterless constructor passes null, and Resource can be assigned
			// later, before Load or Save is called.
			_resource = resource;
		}

		/// <summary>
		/// Initialisiert eine neue Instanz der <see cref="ControlManager"/>-Klasse
		/// </summary>
		public ControlManager()
			: this(null)
		{
		}

		/// <summary>
		/// "Resource"-Objekt
		/// </summary>
		public ResourceCollection Resource
		{
			get
			{
				return _resource;
			}
			set
			{
				// The subscribed resize handlers read Resource when each event fires, so replacing
				// the collection also changes which minimum sizes they enforce.
				_resource = value;
			}
		}

		/// <summary>
		/// Lädt und verteilt die Eigenschaften aus dem verknüpften "Resource"-Objekt auf das "ElTabelleSheet"-Control. Überschriebene Eigenschaften bei den einzelnen Spalten/Zellen bleiben bestehen. Es gelten folgende Konventionen für die Felder: Window = Name der zugehörigen Form, Control = Name des zugehörigen Controls, Column = StartIndex der ersten bzw. Gesamt-Angabe bestehend aus StartIndex-EndIndex (Kopfzeile mit "H" + Index als Zeichenfolge), Row = StartIndex der ersten bzw. Gesamt-Angabe bestehend aus StartIndex-EndIndex (Kopfzeile mit "H" + Index als Zeichenfolge), 
		/// 	z. B.
		///   Window = Form1 Control = table1 Column = H0 Row = H0 Text = ElTabelleSheet-Control
		/// 	Window = Form1 Control = table1 Column = * Row = H0 Text = Tabelle Window = Form1 Control = table1 Column = H0 Row = * Text = Spalten
		/// 	Window = Form1 Control = table1 Column = 0 Row = * Text = Meine Spalte
		/// 	Window = Form1 Control = table1 Column = 0 Row = 0 Text = TextboxSpalte MaxLength = 50
		/// 	Window = Form1 Control = table1 Column = 0 Row = 1 Text = Mein Control
		/// 	Window = Form1 Control = table1 Column = 0-1 Row = * Text = Spalten 1 bis 2 
		/// </summary>
		/// <param name="control">Das ElTabelleSheet-Control</param>
		public void Load(ElTabelleSheet control)
		{
			// Without a collection nothing is loaded. The drawing flags are not touched and no
			// resize handlers are subscribed, because this return happens before the try block.
			if (Resource == null)
				return;
			
			try
			{
				// Redraw, AutoCalculate and TransformEditor are switched off while many cell
				// positions and editors are changed. The finally block switches them back on even
				// if a lookup or an editor assignment throws.
				control.Redraw = false;
				control.AutoCalculate = false;
				control.TransformEditor = false;
				
				// The control-level entry is keyed by form name and control name only. FindForm()
				// must return a form here: for a sheet not yet placed on a form, this and every
				// later key construction throws NullReferenceException.
				ResourceEntity entity = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name));
				if (entity != null)
				{
					// Each property is applied only when the entry sets it, so an entry that
					// carries only a tooltip leaves the text, the enabled state and the visibility
					// as they are.
					if (entity.Text != null)
						control.Text = entity.Text;
					if (entity.ToolTipText != null)
					{
						// A new ToolTip component is created for the tooltip text each time Load
						// finds one.
						ToolTip toolTip = new ToolTip();
						toolTip.SetToolTip(control, entity.ToolTipText);
					}
					if (entity.Enabled.HasValue)
						control.Enabled = entity.Enabled.Value;
					if (entity.Visible.HasValue)
					{
						control.Visible = entity.Visible.Value;
					}
				}
				
				// Corner header cells get the "H" prefix on both keys, so corner cell (0, 0) is
				// looked up as Column "H0", Row "H0". The caption is assigned the entry's Text as
				// it is, null included. With a MaxColumns or MaxRows of 0 the bound is -1 and the
				// loop body never runs.
				for (int c = 0; c <= control.CornerHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.CornerHeaders.MaxRows - 1; r++)
					{
						ResourceEntity entityH = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, string.Format("H{0}", c), string.Format("H{0}", r)));
						if (entityH != null)
						{
							control.CornerHeaders[c, r].Caption = entityH.Text;
						}
					}
				}
				// Column header cells get "H" only on the column key, so header cell (2, 0) is
				// looked up as Column "H2", Row "0". Save writes the same keys, so the two methods
				// must change together.
				for (int c = 0; c <= control.ColumnHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.ColumnHeaders.MaxRows - 1; r++)
					{
						ResourceEntity entityH = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, string.Format("H{0}", c), string.Format("{0}", r)));
						if (entityH != null)
						{
							control.ColumnHeaders[c, r].Caption = entityH.Text;
						}
					}
				}
				// Row header cells get "H" only on the row key, so header cell (0, 3) is looked up
				// as Column "0", Row "H3".
				for (int c = 0; c <= control.RowHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.RowHeaders.MaxRows - 1; r++)
					{
						ResourceEntity entityH = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, string.Format("{0}", c), string.Format("H{0}", r)));
						if (entityH != null)
						{
							control.RowHeaders[c, r].Caption = entityH.Text;
						}
					}
				}
				
				for (int c = 0; c <= control.MaxColumns - 1; c++)
				{
					// Column entries use "*" as the row key, so column 4 is looked up as Column
					// "4", Row "*".
					ResourceEntity entityCol = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, string.Format("{0}", c), "*"));
					// SetEntity runs for every column, even without an entry. With a null entity
					// it assigns nothing, and the column keeps its editor and flags.
					SetEntity(control.Columns[c], entityCol);
					if (entityCol != null)
					{
						if (entityCol.Enabled.HasValue)
							control.Columns[c].Enabled = entityCol.Enabled.Value;
						if (entityCol.Visible.HasValue)
							control.Columns[c].Hidden = !(entityCol.Visible.Value);
					}
					
					// The row loop sits inside the column loop, so each row entry is looked up and
					// applied once per column. For example, 3 columns and 10 rows give 30 row
					// lookups and 30 cell lookups. Save counters the repetition for rows by
					// writing row entries only while c is 0.
					for (int r = 0; r <= control.MaxRows - 1; r++)
					{
						// Row entries use "*" as the column key, so row 7 is looked up as Column
						// "*", Row "7".
						ResourceEntity entityRow = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, "*", string.Format("{0}", r)));
						SetEntity(control.Rows[r], entityRow);
						if (entityRow != null)
						{
							if (entityRow.Enabled.HasValue)
								control.Rows[r].Enabled = entityRow.Enabled.Value;
							if (entityRow.Visible.HasValue)
								control.Rows[r].Hidden = !(entityRow.Visible.Value);
						}
						
						// Cell entries use both numeric keys, so cell (4, 7) is looked up as
						// Column "4", Row "7". Within one pass, a cell's entry is applied after
						// its column's settings and its row's settings.
						ResourceEntity entityCell = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, string.Format("{0}", c), string.Format("{0}", r)));
						// Cell-level SetEntity works on the sheet's current cell through
						// CellEditor, CellValue and CellEnabled. The position must therefore be
						// moved to (c, r) before it is called.
						control.CellPosition = new GrapeCity.Win.ElTabelleSheet.Position(c, r);
						SetEntity(control, entityCell);
					}
				}

				// Event-Handler erstellen
				control.ColumnHeadersRowHeightChanged += new GrapeCity.Win.ElTabelleSheet.ResizedEventHandler(OnColumnHeadersRowHeightChanged);
				// Of the four handlers, only OnColumnWidthChanged and OnRowHeightChanged enforce
				// anything. They read Resource when the event fires, so they also act on resizes
				// made long after Load.
				control.ColumnWidthChanged += new GrapeCity.Win.ElTabelleSheet.ResizedEventHandler(OnColumnWidthChanged);
				control.RowHeadersColumnWidthChanged += new GrapeCity.Win.ElTabelleSheet.ResizedEventHandler(OnRowHeadersColumnWidthChanged);
				control.RowHeightChanged += new GrapeCity.Win.ElTabelleSheet.ResizedEventHandler(OnRowHeightChanged);
			}
			finally
			{
				// Runs on normal exit and on exceptions, so the sheet is not left with drawing
				// switched off after a failing lookup.
				control.TransformEditor = true;
				control.AutoCalculate = true;
				control.Redraw = true;
			}
		}

		/// <summary>
		/// Speichert die Eigenschaften aus der "ElTabelleSheet"-Control Eigenschaften in das verknüpfte "Resource"-Objekt
		/// </summary>
		/// <param name="control">Das "ElTabelleSheet"-Control</param>
		public void Save(ElTabelleSheet control)
		{
			// Unlike Load, Save does not check Resource for null, so any Add throws
			// NullReferenceException if no collection is assigned. How an added entry whose keys
			// already exist is handled is up to ResourceCollection.Add.
			try
			{
				// Only header cells with a non-empty caption produce an entry. The keys follow the
				// scheme Load looks up, with "H" on both keys for corner cells.
				for (int c = 0; c <= control.CornerHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.CornerHeaders.MaxRows - 1; r++)
					{
						string caption = control.CornerHeaders[c, r].Caption;
						if (string.IsNullOrEmpty(caption) == false)
						{
							ResourceEntity entityH = new ResourceEntity()
                            {Window = control.FindForm().Name, Control = control.Name, Column = string.Format("H{0}", c), Row = string.Format("H{0}", r), Text = caption};
                            Resource.Add(entityH);
						}
					}
				}
				// Column header captions are saved as Column "H{c}", Row "{r}", matching the
				// lookups in Load.
				for (int c = 0; c <= control.ColumnHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.ColumnHeaders.MaxRows - 1; r++)
					{
						string caption = control.ColumnHeaders[c, r].Caption;
						if (string.IsNullOrEmpty(caption) == false)
						{
							ResourceEntity entityH = new ResourceEntity()
                            {Window = control.FindForm().Name, Control = control.Name, Column = string.Format("H{0}", c), Row = string.Format("{0}", r), Text = caption};
                            Resource.Add(entityH);
						}
					}
				}
				// Row header captions are saved as Column "{c}", Row "H{r}".
				for (int c = 0; c <= control.RowHeaders.MaxColumns - 1; c++)
				{
					for (int r = 0; r <= control.RowHeaders.MaxRows - 1; r++)
					{
						string caption = control.RowHeaders[c, r].Caption;
						if (string.IsNullOrEmpty(caption) == false)
						{
							ResourceEntity entityH = new ResourceEntity()
                            {Window = control.FindForm().Name, Control = control.Name, Column = string.Format("{0}", c), Row = string.Format("H{0}", r), Text = caption};
                            Resource.Add(entityH);
						}
					}
				}
				
				// For columns and rows, GetEntity fills only Text or Items from the editor.
				// Enabled, Visible, MaxLength and LengthAsByte are therefore not written back.
				for (int c = 0; c <= control.MaxColumns - 1; c++)
				{
					ResourceEntity entityCol = GetEntity(control.Columns[c]);
					if (entityCol != null)
					{
						// An entity is kept only if it has non-empty Text or a non-null Items
						// list. The four keys are filled in here because GetEntity creates
						// entities without them.
						if (string.IsNullOrEmpty(entityCol.Text) == false || entityCol.Items != null)
						{
                            entityCol.Window = control.FindForm().Name;
                            entityCol.Control = control.Name;
                            // Numeric keys are written with the same string.Format("{0}", …) form
                            // that Load uses for its lookups, so the saved keys match.
                            entityCol.Column = string.Format("{0}", c);
                            entityCol.Row = "*";
                            Resource.Add(entityCol);
						}
					}
					
					for (int r = 0; r <= control.MaxRows - 1; r++)
					{
						ResourceEntity entityRow = GetEntity(control.Rows[r]);
						// A row's entity is the same for every column, so it is saved only on the
						// first column pass (c == 0). This keeps each row from being added
						// MaxColumns times.
						if (entityRow != null && c == 0)
						{
							if (string.IsNullOrEmpty(entityRow.Text) == false || entityRow.Items != null)
							{
                                entityRow.Window = control.FindForm().Name;
                                entityRow.Control = control.Name;
                                entityRow.Column = "*";
                                entityRow.Row = string.Format("{0}", r);
                                Resource.Add(entityRow);
							}
						}
						
						// As in Load, the current cell must be moved before GetEntity reads
						// CellEditor and CellValue for (c, r).
						control.CellPosition = new GrapeCity.Win.ElTabelleSheet.Position(c, r);
						// For text, number, date and mask cells the entity carries the cell's
						// value as a string, so filled cells are saved with their contents. Label,
						// button, check box and list cells carry the editor's text or items
						// instead.
						ResourceEntity entityCell = GetEntity(control);
						if (entityCell != null)
						{
							if (string.IsNullOrEmpty(entityCell.Text) == false || entityCell.Items != null)
							{
                                entityCell.Window = control.FindForm().Name;
                                entityCell.Control = control.Name;
                                entityCell.Column = string.Format("{0}", c);
                                entityCell.Row = string.Format("{0}", r);
                                Resource.Add(entityCell);
							}
						}
					}
				}
			}
			catch (Exception)
			{
				throw;
			}
		}

		#region Hilfsmethoden

		/// <summary>
		/// Ermittelt die abweichenden "ResourceEntity"-Eigenschaften der angegebenen "Column"-Instanz
		/// </summary>
		/// <param name="column">"Column"-Instanz</param>
		private ResourceEntity GetEntity(GrapeCity.Win.ElTabelleSheet.Column column)
		{
			// Builds an entity from the column editor's type, and the first matching type test
			// wins. Label, link label, button and check box editors give their Text. Combo box and
			// radio group editors give one item per string, and the superior combo editor gives
			// Content, Description and Value per item. Text, number, date and mask editors, and
			// any other type, leave the result null, so Save writes no column entry for them.
			ResourceEntity entity = null;
			if (column.Editor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)column.Editor;
			}
			else if (column.Editor is ElTabelleEditors.NumberEditor)
			{
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)column.Editor;
			}
			else if (column.Editor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)column.Editor;
			}
			else if (column.Editor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)column.Editor;
			}
			else if (column.Editor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)column.Editor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (column.Editor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)column.Editor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (column.Editor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)column.Editor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (column.Editor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)column.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				// The foreach loop variable is typed string, so each element is cast and a
				// non-string item throws InvalidCastException.
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (column.Editor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)column.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				// Content, Description and Value are passed in that order. SetEntity builds
				// ComboItems back from the same three fields.
				foreach (ElTabelleEditors.ComboItem item in editor.Items)
					list.Add(new ResourceItem(item.Content, item.Description, item.Value));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (column.Editor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)column.Editor;
				entity = new ResourceEntity();
				entity.Text = editor.Text;
			}
			else if (column.Editor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)column.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			// Null tells Save that this column's editor has nothing to store.
			return entity;
		}

		/// <summary>
		/// Ermittelt die abweichenden "ResourceEntity"-Eigenschaften der angegebenen "Row"-Instanz
		/// </summary>
		/// <param name="row">"Row"-Instanz</param>
		private ResourceEntity GetEntity(GrapeCity.Win.ElTabelleSheet.Row row)
		{
			// Applies the same type tests and gives the same results as the column version, but to
			// the row's editor. Text, number, date and mask editors again yield null.
			ResourceEntity entity = null;
			if (row.Editor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)row.Editor;
			}
			else if (row.Editor is ElTabelleEditors.NumberEditor)
			{
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)row.Editor;
			}
			else if (row.Editor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)row.Editor;
			}
			else if (row.Editor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)row.Editor;
			}
			else if (row.Editor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)row.Editor;
				entity = new ResourceEntity();
				entity.Text = editor.Text;
			}
			else if (row.Editor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)row.Editor;
				entity = new ResourceEntity();
				entity.Text = editor.Text;
			}
			else if (row.Editor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)row.Editor;
				entity = new ResourceEntity();
				entity.Text = editor.Text;
			}
			else if (row.Editor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)row.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (row.Editor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)row.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (ElTabelleEditors.ComboItem item in editor.Items)
					list.Add(new ResourceItem(item.Content, item.Description, item.Value));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (row.Editor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)row.Editor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (row.Editor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)row.Editor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			return entity;
		}

		/// <summary>
		/// Ermittelt die abweichenden "ResourceEntity"-Eigenschaften des angegebenen "ElTabelleSheet"-Control
		/// </summary>
		/// <param name="control">"ElTabelleSheet"-Instanz</param>
		private ResourceEntity GetEntity(ElTabelleSheet control)
		{
			// Reads the current cell, which the caller sets through CellPosition. Unlike the
			// column and row versions, text, number, date and mask editors produce an entity whose
			// Text is Convert.ToString of CellValue. A null value becomes an empty string, which
			// Save's non-empty Text test filters out.
			ResourceEntity entity = null;
			if (control.CellEditor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)control.CellEditor;
				// Convert.ToString(object) formats with the current culture, so a double 1234.5 is
				// stored as "1234,5" under German and as "1234.5" under English. Load writes that
				// string back into CellValue unchanged.
				entity = new ResourceEntity()
                {Text = Convert.ToString(control.CellValue)};
            }
			else if (control.CellEditor is ElTabelleEditors.NumberEditor)
			{
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = Convert.ToString(control.CellValue)};
            }
			else if (control.CellEditor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = Convert.ToString(control.CellValue)};
            }
			else if (control.CellEditor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = Convert.ToString(control.CellValue)};
            }
			else if (control.CellEditor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (control.CellEditor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (control.CellEditor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (control.CellEditor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)control.CellEditor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (control.CellEditor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)control.CellEditor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (ElTabelleEditors.ComboItem item in editor.Items)
					list.Add(new ResourceItem(item.Content, item.Description, item.Value));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			else if (control.CellEditor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)control.CellEditor;
				entity = new ResourceEntity()
                {Text = editor.Text};
            }
			else if (control.CellEditor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)control.CellEditor;
				List<ResourceItem> list = new List<ResourceItem>();
				foreach (string item in editor.Items)
					list.Add(new ResourceItem(item));
				entity = new ResourceEntity();
				entity.Items.AddRange(list);
			}
			return entity;
		}

		/// <summary>
		/// Setzt die "ResourceEntity"-Eigenschaften für die angegebene "Column"-Instanz
		/// </summary>
		/// <param name="column">"Column"-Instanz</param>
		/// <param name="entity">"ResourceEntity"-Instanz</param>
		private void SetEntity(GrapeCity.Win.ElTabelleSheet.Column column, ResourceEntity entity)
		{
			// Enabled and Visible apply whatever the editor type is. Visible false sets Hidden to
			// true.
			if (entity != null)
			{
				if (entity.Enabled.HasValue)
					column.Enabled = entity.Enabled.Value;
				if (entity.Visible.HasValue)
					column.Hidden = !(entity.Visible.Value);
			}
			
			// Each branch clones the column's editor, changes the clone and assigns it back to the
			// column. When entity is null the clone is dropped and the column keeps its editor.
			// The first matching type test wins.
			if (column.Editor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)column.Editor.Clone();
				if (entity != null)
				{
					// MaxLength and LengthAsByte are applied only for text and combo box editors.
					// For other editor types these entity values have no effect on columns.
					if (entity.MaxLength.HasValue)
						editor.MaxLength = entity.MaxLength.Value;
					if (entity.LengthAsByte.HasValue)
						editor.LengthAsByte = entity.LengthAsByte.Value;
					
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.NumberEditor)
			{
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)column.Editor.Clone();
			}
			else if (column.Editor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)column.Editor.Clone();
			}
			else if (column.Editor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)column.Editor.Clone();
			}
			else if (column.Editor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					// Text is copied only when it is set, so an entry that only sets Enabled or
					// Visible keeps the caption.
					if (entity.Text != null)
						editor.Text = entity.Text;
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					if (entity.Text != null)
						editor.Text = entity.Text;
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					if (entity.Text != null)
						editor.Text = entity.Text;
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					if (entity.MaxLength.HasValue)
						editor.MaxLength = entity.MaxLength.Value;
					if (entity.LengthAsByte.HasValue)
						editor.LengthAsByte = entity.LengthAsByte.Value;
					// A null or empty Items list keeps the existing items. A non-empty list
					// replaces all of them, in entity order, with each item's Content.
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						// Each resource item becomes a ComboItem carrying Content, Description and
						// Value. Enabled and Visible are copied only when set; otherwise the
						// ComboItem keeps its own defaults.
						List<ElTabelleEditors.ComboItem> list = new List<ElTabelleEditors.ComboItem>();
						foreach (ResourceItem item in entity.Items)
						{
							ElTabelleEditors.ComboItem comboItem = new ElTabelleEditors.ComboItem(0, null, item.Content, item.Description, item.Value);
							if (item.Enabled.HasValue)
								comboItem.Enabled = item.Enabled.Value;
							if (item.Visible.HasValue)
								comboItem.Visible = item.Visible.Value;
							list.Add(comboItem);
						}
						// The old items are cleared only after the new list is fully built. If
						// building throws, the column's editor is never reassigned and stays
						// unchanged.
						editor.Items.Clear();
						editor.Items.AddRange(list.ToArray());
					}
					
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)column.Editor.Clone();
				if (entity != null)
				{
					if (entity.Text != null)
						editor.Text = entity.Text;
					column.Editor = editor;
				}
			}
			else if (column.Editor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)column.Editor.Clone();
				
				if (entity != null)
				{
					// Radio group options are replaced by each item's Content under the same
					// non-empty rule. Description and Value are not used here.
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					column.Editor = editor;
				}
			}
		}

		/// <summary>
		/// Setzt die "ResourceEntity"-Eigenschaften für die angegebene "Row"-Instanz
		/// </summary>
		/// <param name="row">"Row"-Instanz</param>
		/// <param name="entity">"ResourceEntity"-Instanz</param>
		private void SetEntity(GrapeCity.Win.ElTabelleSheet.Row row, ResourceEntity entity)
		{
			// Row version: Enabled and Visible are handled as for columns. No MaxLength or
			// LengthAsByte is applied to rows.
			if (entity != null)
			{
				if (entity.Enabled.HasValue)
					row.Enabled = entity.Enabled.Value;
				if (entity.Visible.HasValue)
					row.Hidden = !(entity.Visible.Value);
			}
			
			if (row.Editor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)row.Editor.Clone();
			}
			else if (row.Editor is ElTabelleEditors.NumberEditor)
			{
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)row.Editor.Clone();
			}
			else if (row.Editor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)row.Editor.Clone();
			}
			else if (row.Editor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)row.Editor.Clone();
			}
			else if (row.Editor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)row.Editor.Clone();
				if (entity != null)
				{
					editor.Text = entity.Text;
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)row.Editor.Clone();
				if (entity != null)
				{
					editor.Text = entity.Text;
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)row.Editor.Clone();
				if (entity != null)
				{
					editor.Text = entity.Text;
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)row.Editor.Clone();
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)row.Editor.Clone();
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						List<ElTabelleEditors.ComboItem> list = new List<ElTabelleEditors.ComboItem>();
						foreach (ResourceItem item in entity.Items)
						{
							ElTabelleEditors.ComboItem comboItem = new ElTabelleEditors.ComboItem(0, null, item.Content, item.Description, item.Value);
							if (item.Enabled.HasValue)
								comboItem.Enabled = item.Enabled.Value;
							if (item.Visible.HasValue)
								comboItem.Visible = item.Visible.Value;
							list.Add(comboItem);
						}
						editor.Items.Clear();
						editor.Items.AddRange(list.ToArray());
					}
					
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)row.Editor.Clone();
				if (entity != null)
				{
					editor.Text = entity.Text;
					row.Editor = editor;
				}
			}
			else if (row.Editor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)row.Editor.Clone();
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					row.Editor = editor;
				}
			}
		}

		/// <summary>
		/// Setzt die "ResourceEntity"-Eigenschaften für die aktuelle Zelle des angegebenen "ElTabelleSheet"-Control
		/// </summary>
		/// <param name="control">"ElTabelleSheet"-Instanz</param>
		/// <param name="entity">"ResourceEntity"-Instanz</param>
		private void SetEntity(ElTabelleSheet control, ResourceEntity entity)
		{
			// Acts on the current cell chosen by the caller. At cell level only Enabled is
			// applied; the entry's Visible value is not used.
			if (entity != null)
			{
				if (entity.Enabled.HasValue)
					control.CellEnabled = entity.Enabled.Value;
			}
			
			// For text, date and mask cells the entry's Text becomes the cell value as a string.
			// The cloned editor is not assigned, so the cell keeps its existing editor.
			if (control.CellEditor is ElTabelleEditors.TextEditor)
			{
				ElTabelleEditors.TextEditor editor = (ElTabelleEditors.TextEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					if (entity.Text != null)
						control.CellValue = entity.Text;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.NumberEditor)
			{
				// Number cells get a clone with the current culture's separators. The clone is
				// assigned even without an entry, so every number cell visited by Load takes those
				// separators.
				ElTabelleEditors.NumberEditor editor = (ElTabelleEditors.NumberEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					// The value is assigned as a string, the same form GetEntity produces with
					// Convert.ToString. A Save followed by a Load under the same culture therefore
					// writes back the same text.
					if (entity.Text != null)
						control.CellValue = entity.Text;
				}
				
				SetNumberEditor(editor);
				control.CellEditor = editor;
			}
			else if (control.CellEditor is ElTabelleEditors.DateEditor)
			{
				ElTabelleEditors.DateEditor editor = (ElTabelleEditors.DateEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					if (entity.Text != null)
						control.CellValue = entity.Text;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.MaskEditor)
			{
				ElTabelleEditors.MaskEditor editor = (ElTabelleEditors.MaskEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					if (entity.Text != null)
						control.CellValue = entity.Text;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.LabelEditor)
			{
				ElTabelleEditors.LabelEditor editor = (ElTabelleEditors.LabelEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					editor.Text = entity.Text;
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.LinkLabelEditor)
			{
				ElTabelleEditors.LinkLabelEditor editor = (ElTabelleEditors.LinkLabelEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					editor.Text = entity.Text;
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.ButtonEditor)
			{
				ElTabelleEditors.ButtonEditor editor = (ElTabelleEditors.ButtonEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					editor.Text = entity.Text;
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.ComboBoxEditor)
			{
				ElTabelleEditors.ComboBoxEditor editor = (ElTabelleEditors.ComboBoxEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					// The clone is assigned whenever an entry exists, even if its Items list left
					// the options unchanged.
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.SuperiorComboEditor)
			{
				ElTabelleEditors.SuperiorComboEditor editor = (ElTabelleEditors.SuperiorComboEditor)control.CellEditor.Clone();
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						List<ElTabelleEditors.ComboItem> list = new List<ElTabelleEditors.ComboItem>();
						foreach (ResourceItem item in entity.Items)
						{
							ElTabelleEditors.ComboItem comboItem = new ElTabelleEditors.ComboItem(0, null, item.Content, item.Description, item.Value);
							if (item.Enabled.HasValue)
								comboItem.Enabled = item.Enabled.Value;
							if (item.Visible.HasValue)
								comboItem.Visible = item.Visible.Value;
							list.Add(comboItem);
						}
						editor.Items.Clear();
						editor.Items.AddRange(list.ToArray());
					}
					
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.CheckBoxEditor)
			{
				ElTabelleEditors.CheckBoxEditor editor = (ElTabelleEditors.CheckBoxEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					editor.Text = entity.Text;
					control.CellEditor = editor;
				}
			}
			else if (control.CellEditor is ElTabelleEditors.RadioGroupEditor)
			{
				ElTabelleEditors.RadioGroupEditor editor = (ElTabelleEditors.RadioGroupEditor)control.CellEditor.Clone();
				
				if (entity != null)
				{
					if (entity.Items != null && entity.Items.Count > 0)
					{
						editor.Items.Clear();
						foreach (ResourceItem item in entity.Items)
							editor.Items.Add(item.Content);
					}
					
					control.CellEditor = editor;
				}
			}
		}

		/// <summary>
		/// Setzt die aktuellen Wert für "DecimalPoint" und "Separator" im "NumberEditor"
		/// </summary>
		/// <param name="editor">"NumberEditor"-Instanz</param>
		private void SetNumberEditor(ElTabelleEditors.NumberEditor editor)
		{
			// Trennzeichen aktualisieren
			NumberFormatInfo formatInfo = NumberFormatInfo.CurrentInfo;
			// Only the first character of each separator string is used, because the editor takes
			// a single char. For example, de-DE gives ',' as the decimal point and '.' as the
			// group separator, and en-US gives the reverse. An empty separator string would make
			// the [0] access throw IndexOutOfRangeException.
			char[] decSeparator = formatInfo.NumberDecimalSeparator.ToCharArray();
			editor.DecimalPoint = decSeparator[0];
			char[] groupSeparator = formatInfo.NumberGroupSeparator.ToCharArray();
			editor.Separator = groupSeparator[0];
		}

		#region Event-Handler

		/// <summary>
		/// Event-Handler für "ColumnHeadersRowHeightChanged"
		/// </summary>
		/// <param name="sender">"ElTabelleSheet"-Control</param>
		/// <param name="e">EventArgs</param>
		private void OnColumnHeadersRowHeightChanged(object sender, GrapeCity.Win.ElTabelleSheet.ResizedEventArgs e)
		{
		}

		/// <summary>
		/// Event-Handler für "ColumnWidthChanged"
		/// </summary>
		/// <param name="sender">"ElTabelleSheet"-Control</param>
		/// <param name="e">EventArgs</param>
		private void OnColumnWidthChanged(object sender, GrapeCity.Win.ElTabelleSheet.ResizedEventArgs e)
		{
			if (Resource == null)
				return;
			
			// The cast throws InvalidCastException if the sender is not a sheet. A null sender
			// passes the cast and is caught by the check below.
			ElTabelleSheet control = (ElTabelleSheet)sender;
			// Without a form there is no form name for the lookup keys, so the handler does
			// nothing.
			if (control == null || control.FindForm() == null)
				return;
			
			//Textbreite anpassen falls
			for (int c = e.SpanSize.Start; c <= e.SpanSize.Start + e.SpanSize.Count - 1; c++)
			{
				// Every column in the resized span is checked, from Start through Start + Count -
				// 1. For example, Start 2 and Count 3 check columns 2, 3 and 4. With a
				// MinimumWidth of 80 and a new size of 50, each is set back to 80. When no minimum
				// is found the result is -1, and nothing changes unless Size is below -1.
				int value = GetMinimumWidth(control, string.Format("{0}", c));
				if (e.SpanSize.Size < value)
				{
					control.Columns[c].Width = value;
				}
			}
		}

		/// <summary>
		/// Event-Handler für "RowHeadersColumnWidthChanged"
		/// </summary>
		/// <param name="sender">"ElTabelleSheet"-Control</param>
		/// <param name="e">EventArgs</param>
		private void OnRowHeadersColumnWidthChanged(object sender, GrapeCity.Win.ElTabelleSheet.ResizedEventArgs e)
		{
		}

		/// <summary>
		/// Event-Handler für "RowHeightChanged"
		/// </summary>
		/// <param name="sender">"ElTabelleSheet"-Control</param>
		/// <param name="e">EventArgs</param>
		private void OnRowHeightChanged(object sender, GrapeCity.Win.ElTabelleSheet.ResizedEventArgs e)
		{
			// Same guards as the width handler: no collection, no sheet or no form means nothing
			// is enforced.
			if (Resource == null)
				return;
			
			ElTabelleSheet control = (ElTabelleSheet)sender;
			if (control == null || control.FindForm() == null)
				return;
			
			//Texthoehe anpassen falls
			for (int c = e.SpanSize.Start; c <= e.SpanSize.Start + e.SpanSize.Count - 1; c++)
			{
				// Works like the width handler, but for rows. The loop variable is a row index,
				// and GetMinimumHeight looks it up as Column "*", Row "{index}".
				int value = GetMinimumHeight(control, string.Format("{0}", c));
				if (e.SpanSize.Size < value)
				{
					control.Rows[c].Height = value;
				}
			}
		}

		/// <summary>
		/// Looks for MinimumWidth first on the column's own entry (Column index, Row "*"), then on
		/// the sheet-wide entry (Column "*", Row "*"). The fallback is used only when no column
		/// entry exists, so a column entry without MinimumWidth returns -1 even if the sheet-wide
		/// entry has one. Callers must make sure Resource and FindForm() are not null, as the width
		/// handler does.
		/// </summary>
		private int GetMinimumWidth(ElTabelleSheet control, string columnIndex)
		{
			// erst ColumnIndex, dann Standard-Eigenschaft! (nur ColumnIndex ungleich *!)
			ResourceEntity entityCol = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, columnIndex, "*"));
			if (entityCol == null)
				entityCol = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, "*", "*"));
			
			if (entityCol == null || !entityCol.MinimumWidth.HasValue)
				return -1;
			
			return entityCol.MinimumWidth.Value;
		}

		/// <summary>
		/// Row counterpart: it tries Column "*", Row index first, then Column "*", Row "*". A row
		/// entry that is found but has no MinimumHeight gives -1 without trying the fallback.
		/// </summary>
		private int GetMinimumHeight(ElTabelleSheet control, string rowIndex)
		{
			// erst RowIndex, dann Standard-Eigenschaft! (nur RowIndex ungleich *!)
			ResourceEntity entityRow = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, "*", rowIndex));
			if (entityRow == null)
				entityRow = Resource.GetResourceEntity(new ResourceEntity(control.FindForm().Name, control.Name, "*", "*"));
				
			if (entityRow == null || !entityRow.MinimumHeight.HasValue)
				return -1;
			
			return entityRow.MinimumHeight.Value;
		}

		#endregion

		#endregion
	}
}
