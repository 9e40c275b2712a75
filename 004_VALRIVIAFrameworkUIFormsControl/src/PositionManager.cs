/*
 * Saves and restores window layout in an XML settings file: form bounds and window state,
 * SplitContainer splitter distances, and column widths of AbstractListView controls, keyed by the
 * form name or by "form.control" names. Load and Save each read the whole file through LoadFile
 * into a sorted PositionCollection, walk Controls, and handle each control by its type. Save then
 * writes the updated collection back to Path. Grid controls recognised by base type name are
 * passed to a helper object created by reflection, when one could be created. Controls must be set
 * before Load or Save, since both enumerate it directly.
 */
using System;
using System.IO;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using VALRIVIA.Framework.Util;
using VALRIVIA.Framework.Serialization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// コントロールのサイズ等を管理するクラスを表します。
	/// </summary>
	public class PositionManager
	{
		/// <summary>
		/// The entry assembly's file path with ".setting" appended, for example "App.exe" becomes
		/// "App.exe.setting". The constructors read this when they run, so SetDefaultPath only
		/// affects managers created after it is called.
		/// </summary>
		private static string _defaultPath = string.Format(@"{0}.setting", AppUtils.GetEntryAssembly().Location );
		private string _path = string.Empty;
		private ControlMappingCollection _controls;

        //ピボット用
        private object _instance;

		/// <summary>
		/// 設定ファイルを取得または設定します。
		/// </summary>
		public string Path
		{
			get { return this._path; }
			set { this._path = value; }
		}

		/// <summary>
		/// フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。")]
		public ControlMappingCollection Controls
		{
			get { return this._controls; }
			set { this._controls = value; }
		}

		/// <summary>
		/// <see cref="PositionManager"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public PositionManager()
			: this(null)
		{
		}

		/// <summary>
		/// コントロールのコレクションを指定して、<see cref="PositionManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		public PositionManager(ControlMappingCollection controls)
			: this(_defaultPath, controls)
		{
		}

		/// <summary>
		/// 設定ファイルおよびコントロールのコレクションを指定して、<see cref="PositionManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		public PositionManager(string path, ControlMappingCollection controls)
		{
			// The path is stored unchecked here; LoadFile and Save use it as given.
			this._path = path;
			this._controls = controls;

            //--------------------------------------------------------
            // ピボット対応用コード
            //--------------------------------------------------------
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle",
                    "VALRIVIA.Framework.UI.Forms.Control.PositionManager");
            // Each attempt runs only if every earlier one returned null, so the first assembly in
            // this order that yields an instance is used. If none does, _instance stays null and
            // grid controls are skipped in Load and Save.
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle.v41",
                    "VALRIVIA.Framework.UI.Forms.Control.PositionManager");
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.1",
                    "VALRIVIA.Framework.UI.Forms.Control.PositionManager");
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.2",
                    "VALRIVIA.Framework.UI.Forms.Control.PositionManager");
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v18.1",
                    "VALRIVIA.Framework.UI.Forms.Control.PositionManager");
        }

		/// <summary>
		/// 保存した位置を表示します。
		/// </summary>
		public void Load()
		{
			// ステータス情報を読み込む
			PositionCollection collection = this.LoadFile();

			// Each control goes through exactly one branch, tested in this order, so a grid type
			// that also matched a later branch is still handled only by the helper.
			foreach (ControlMapping mapping in this.Controls)
			{
				System.Windows.Forms.Control con = mapping.Control;
				if (con != null)
				{
					// ElTabelle シートかどうか
					if (ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelle.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
					{
                        if (this._instance != null)
                        {
                            // The method is looked up by name with the control's runtime type as
                            // the parameter type; if the helper has no such method, the
                            // null-conditional call does nothing.
                            this._instance.GetType().GetMethod("Load", new[] { con.GetType() })?.Invoke(this._instance, new object[] { con });
                        }
					}

					// フォームの場合
					else if (con is Form)
					{
						// フォーム管理名の取得
						string windowName = con.Name;

						// フォームのサイズを変更可能とするか
						bool can = true;
						// Only the two sizable border styles count as resizable; forms with any
						// other style get only their location restored.
						switch (((Form)con).FormBorderStyle)
						{
							case FormBorderStyle.Sizable:
							case FormBorderStyle.SizableToolWindow:
								break;

							default:
								can = false;
								break;
						}

						// 取得
						PositionEntity entity = collection.GetPositionEntity(windowName);
						// A form with no saved entry, such as one never saved before, keeps its
						// current bounds.
						if (entity != null)
						{
							con.Location = entity.Location;

							// サイズを変更可能であれば
							if (can)
							{
								// The size is applied before WindowState. Save stores the restore
								// bounds for maximized or minimized forms, so the form keeps
								// sensible normal bounds when it leaves that state.
								con.Size = entity.Size;
								((Form)con).WindowState = entity.State;
							}
						}
					}
					// パネルスプリットの場合
					else if (con is SplitContainer)
					{
						// Unnamed SplitContainers are skipped because their key would be just the
						// form name plus a trailing dot.
						if (!string.IsNullOrEmpty(con.Name))
						{
							// フォーム管理名の取得
							string windowName = string.Format("{0}.{1}", con.FindForm().Name, con.Name);

							// 取得
							PositionEntity entity = collection.GetPositionEntity(windowName);
							if (entity != null)
							{
								SplitContainer pane = (SplitContainer)con;
								if (!pane.IsSplitterFixed)
								{
									pane.Size = entity.Size;
									// Save stores the splitter distance in Location.X, with Y
									// always 0.
									int location = entity.Location.X;

									if (pane.Orientation == Orientation.Vertical)
									{
										// Clamped to the current pane extent; for example, a saved
										// 400 in a pane now 300 wide becomes 300.
										location = Math.Min(location, pane.Width);
									}
									else
									{
										location = Math.Min(location, pane.Height);
									}

									// The distance is applied only when it is strictly greater
									// than both minimum sizes; with minimums of 25 and 25, a saved
									// 20 is ignored.
									if (location > pane.Panel1MinSize && location > pane.Panel2MinSize)
									{
										pane.SplitterDistance = location;
									}
								}
							}
						}
					}
					// リストビューの場合
					else if (con is AbstractListView)
					{
						AbstractListView listView = (AbstractListView)con;
						if (listView.SaveColumnWidth)
						{
							// Each column key is "form.control" plus the column Name, or plus the
							// index when the name is empty. For example, an unnamed third column
							// gives "MainForm.list1.2". The width is read from Size.Width.
							for (int i = 0; i <= listView.Columns.Count - 1; i++)
							{
								// フォーム管理名の取得
								string windowName = string.Format("{0}.{1}", con.FindForm().Name, con.Name);

								// カラム名があればカラム名を
								// なければインデックスを付ける
								if (string.IsNullOrEmpty(listView.Columns[i].Name))
								{
									windowName += string.Format(".{0}", i);
								}
								else
								{
									windowName += string.Format(".{0}", listView.Columns[i].Name);
								}

								// 取得
								PositionEntity entity = collection.GetPositionEntity(windowName);
								if (entity != null)
								{
									listView.Columns[i].Width = entity.Size.Width;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// 指定した位置の情報を保存します。
		/// </summary>
		public void Save()
		{
			// ステータス情報を読み込む
			PositionCollection collection = this.LoadFile();

			// The existing file is read first, so entries for controls not in this manager survive
			// the rewrite.
			foreach (ControlMapping mapping in this.Controls)
			{
				System.Windows.Forms.Control con = mapping.Control;
				if (con != null)
				{
                    // ElTabelle シートかどうか
					if (ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelle.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
					{
                        if (this._instance != null)
                        {
                            this._instance.GetType().GetMethod("Save", new[] { con.GetType() })?.Invoke(this._instance ,new object[] { con });
                        }
					}
					// フォームの場合
					else if (con is Form)
					{
						// フォーム管理名の取得
						string windowName = con.Name;

						// ウィンドウステータスの作成
						PositionEntity entity = new PositionEntity(windowName);
						// When the form is maximized or minimized, RestoreBounds supplies the
						// normal bounds instead of the current ones.
						if (((Form)con).WindowState == FormWindowState.Normal)
						{
							entity.Size = con.Size;
							entity.Location = con.Location;
						}
						else
						{
							Rectangle rectangle = ((Form)con).RestoreBounds;
							entity.Size = rectangle.Size;
							entity.Location = rectangle.Location;
						}
						// The state is stored as it is, so a form saved maximized reopens
						// maximized through Load.
						entity.State = ((Form)con).WindowState;

						// ステータス情報の設定・保存
						collection.SetPositionEntity(windowName, entity);
					}
					// パネルスプリットの場合
					else if (con is SplitContainer)
					{
						if (!string.IsNullOrEmpty(con.Name))
						{
							// フォーム管理名の取得
							string windowName = string.Format("{0}.{1}", con.FindForm().Name, con.Name);

							SplitContainer control = (SplitContainer)con;
							if (!control.IsSplitterFixed)
							{
								// ウィンドウステータスの作成
								PositionEntity entity = new PositionEntity(windowName, new Point(control.SplitterDistance, 0), control.Size);

								// ステータス情報の設定・保存
								collection.SetPositionEntity(windowName, entity);
							}
						}
					}
					// リストビューの場合
					else if (con is AbstractListView)
					{
						AbstractListView listView = (AbstractListView)con;
						if (listView.SaveColumnWidth)
						{
							for (int i = 0; i <= listView.Columns.Count - 1; i++)
							{
								// フォーム管理名の取得
								string windowName = string.Format("{0}.{1}", con.FindForm().Name, con.Name);

								// カラム名があればカラム名を
								// なければインデックスを付ける
								if (string.IsNullOrEmpty(listView.Columns[i].Name))
								{
									windowName += string.Format(".{0}", i);
								}
								else
								{
									windowName += string.Format(".{0}", listView.Columns[i].Name);
								}

								// ウィンドウステータスの作成
								PositionEntity entity = new PositionEntity(windowName);
								// Only the width matters for columns; the height is stored as 0.
								entity.Size = new Size(listView.Columns[i].Width, 0);

								// ステータス情報の設定・保存
								collection.SetPositionEntity(windowName, entity);
							}
						}
					}
				}
			}
			// リソースファイルを保存
			new XmlFileSerializer<PositionCollection>().Serialize(this.Path, collection);
		}

		/// <summary>
		/// ファイルからステータス情報を読み込み、<see cref="PositionCollection"/>で取得します。
		/// </summary>
		public PositionCollection LoadFile()
		{
			// Any exception from deserializing, such as a missing or malformed file, is swallowed,
			// and an empty collection is used instead.
			PositionCollection collection = null;

			try
			{
				collection = new XmlFileSerializer<PositionCollection>().Deserialize(this.Path);
			}
			catch (Exception)
			{ }

			if (collection == null)
			{
				collection = new PositionCollection();
			}

			// Sorting is required because GetPositionEntity finds entries by binary search.
			collection.Sort();
			return collection;
		}

		/// <summary>
		/// 設定ファイルのデフォルトのパスを設定します。
		/// </summary>
		public static void SetDefaultPath(string path)
		{
			// Rejects a null or empty path, or one whose directory does not exist yet; the file
			// itself need not exist.
			if (string.IsNullOrEmpty(path) || !Directory.Exists(System.IO.Path.GetDirectoryName(path)))
			{
				throw new ArgumentException("有効なパスを指定してください。", "path");
			}

			_defaultPath = path;
		}
	}
}
