/*
 * Builds the rows of CSV engineering data files from a loaded project and a set of templates, then
 * writes the rows to disk. Initialize stores the project and the templates, loading the system
 * model's template when none are passed. CreateData walks each template whose SourceType is the
 * create string and appends its header rows and body rows to Results. Output writes the Results
 * rows whose Key matches each output template's FileName. Body rows come from indoor units,
 * outdoor units, relay interfaces, common values, repeated common values, constants or state text,
 * with every field resolved by keyword through GetFieldValue and GetProjectValue. State text
 * blocks share patterns through _statePatterns, so the order of calls, templates and blocks
 * matters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Midarel.Entity;
using Midarel.Manager;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Utility;
using VALRIVIA.Framework.Util;
using System.IO;

namespace Midarel.SFC.Manager
{
	/// <summary>
	/// 施工データファイルを生成します。
	/// </summary>
	public class EngineerFileManager
	{
		#region プロパティ

		        /// <summary>
		/// 読み込んだプロジェクトを取得します。
		/// </summary>
		public EngineerFileProjectModel Project { get; private set; }

		/// <summary>
		/// 読み込んだテンプレートを取得します。
		/// </summary>
		public TemplateCollection Templates { get; private set; }

		/// <summary>
		/// 生成したデータを取得します。
		/// </summary>
		public EngineerFileResultModel[] Results { get; private set; }

		/// <summary>
		/// 出力するテキストファイルのエンコードを取得します。
		/// </summary>
		public Encoding Encoding { get; private set; }

		/// <summary>
		/// BACnet設定を取得します。
		/// </summary>
		public Settings Settings
		{
			// Null while no project is loaded; the generation methods read settings through this
			// property, so Initialize must have stored a project before they run.
			get { return Project?.Common.BACnetSetting; }
		}

		#endregion

		#region 定数

		/// <summary>
		/// データ生成する文字列を表します。
		/// </summary>
		private readonly string SourceCreateData = "CreateEngineerFile";

		/// <summary>
		/// データ出力する文字列を表します。
		/// </summary>
		private readonly string SourceOutput = "OutputEngineerFile";

		// The template areas carry 008's FormatAreas names: Header (header lines), Body (object
		// blocks), Field (field count of a block), Item (the fields "block_field") and Value (the
		// CSV separator).

		#endregion

		#region メンバー

		/// <summary>
		/// 状態の文字列パターンを表します。
		/// </summary>
		EngineerFileStateTextModel[] _statePatterns;

		#endregion

		#region メソッド

		        /// <summary>
				/// プロジェクト・テンプレートを初期化します。
				/// </summary>
				/// <param name="project"></param>
				/// <param name="templates"></param>
		public void Initialize(EngineerFileProjectModel project, TemplateCollection templates = null)
		{
			// 結果のクリア
			ClearResult();

			// Project is assigned before the template fallback because Settings, read just below,
			// is derived from it.
			Project = project;

			Templates = templates;
			if (Templates == null)
			{
				// The system type and model number come from the project's BACnet settings; the
				// last argument is passed as false.
				SystemModelDefault model = new SystemModelDefaultManager().GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, false);

				// テンプレートが未指定の場合で、システム機種情報にも無い場合、エラー
				if (model == null)
				{
					throw new ReadSettingFileException(MessageID.CanNotOpenTemplate);
				}

				// The template path of the system model is under the application folder.
				Templates = new TemplateManager().Load(model.GetTemplateFullPath());
			}
		}

		/// <summary>
		/// 結果をクリアします。
		/// </summary>
		public void ClearResult()
		{
			// Results is emptied to an empty array rather than null, so an Output call before
			// CreateData writes files with no rows.
			Results = new EngineerFileResultModel[] { };
			// _statePatterns is the shared state-text registry. StateText blocks add patterns to
			// it, *OutputAddPattern blocks give them reference numbers, and StateReferenceNo
			// fields of indoor rows look them up; clearing it keeps an earlier run's patterns from
			// matching.
			_statePatterns = new EngineerFileStateTextModel[] { };
		}

		/// <summary>
		/// データ生成します。
		/// </summary>
		public void CreateData()
		{
			// 結果のクリア
			ClearResult();

			// Templates are processed in collection order, so patterns registered by one template
			// are visible to the templates after it.
			var createDataTemplates = Templates.Items.Where(t => t.SourceType.Equals(SourceCreateData));
			// AddRange enumerates each lazy query immediately, so the changes the queries make to
			// _statePatterns happen in template order and, within a template, in block order.
			var dataList = new List<EngineerFileResultModel>();

			// テンプレート
			createDataTemplates.Iterate(template =>
				{
					// 見出し部の取得
					dataList.AddRange(GetResultHeader(template));

					// 明細部の取得
					dataList.AddRange(GetResultData(template));
				}
			);

			// 配列化
			Results = dataList.ToArray();
		}

		/// <summary>
		/// データ出力を行います。
		/// </summary>
		public void Output()
		{
			// Each output template writes one file from the rows whose Key equals its FileName, so
			// a create template and an output template produce a file only when they share a
			// FileName.
			var outputTemplates = Templates.Items.Where(t => t.SourceType.Equals(SourceOutput));

			// テンプレート
			outputTemplates.Iterate(t => OutputResult(t));
		}

		#region [内部メソッド] 見出し部の生成

		/// <summary>
		/// 生成結果の見出し部を取得します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <returns></returns>
		private IEnumerable<EngineerFileResultModel> GetResultHeader(TemplateEntity template, int index = 0)
		{
			int count = 0;
			// The Header area value is the number of header lines; a missing or non-numeric value
			// gives 0 and no header rows.
			int.TryParse(template.GetTemplate(FormatAreas.Header)?.GetOrDefault(x => x.Value), out count);

			// 見出し部の行数分ループ
			return Enumerable.Range(0, count)
				.Select(i =>
				{
					// Header lines are looked up by their index as text, "0", "1" and so on.
					FormatEntity field = template.GetTemplate(FormatAreas.Header, i.ToString());
					string line = GetFieldValue(field);
					string[] items;

					// With *ReplaceProperty the line from GetFieldValue is a format string, and
					// its {0} is filled with the project value named by SubValue[1].
					if (field.Values(',').HasKeyword("*ReplaceProperty"))
					{
						string replaceItem = GetProjectValue(field.SubValue[1]);
						line = string.Format(line, replaceItem);
					}

					// Each character of Separator counts as a split point.
					items = line.Split(template.Separator.ToCharArray());

					// index is a local copy advanced as rows are enumerated, so header rows are
					// numbered from 0 on every call.
					return new EngineerFileResultModel()
					{
						Index = index++,
						Type  = EngineerFileResultType.Header,
						Key   = template.FileName,
						Items = items
					};
				});
		}

		#endregion

		#region [内部メソッド] 明細部の生成

		/// <summary>
		/// 生成結果の明細部を取得します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <returns></returns>
		private IEnumerable<EngineerFileResultModel> GetResultData(TemplateEntity template, int index = 0)
		{
			int loopCount = 0;
			// The Body area value is the number of blocks; a missing or non-numeric value gives no
			// body rows.
			int.TryParse(template.GetTemplate(FormatAreas.Body)?.GetOrDefault(x => x.Value), out loopCount);

			// 明細部のパターン分ループ
			return Enumerable.Range(0, loopCount)
				.Select(i =>
				{
					FormatEntity loop = template.GetTemplate(FormatAreas.Body, i.ToString());
					string[] loopKeys = loop?.Values(',');
					
					if (loopKeys == null)
					{
						// A missing body entry is treated as one empty key, and the object-type
						// lookup below then decides whether it is used.
						loopKeys = new string[] { string.Empty };
					}
					
					// 定数定義の場合
					if (loopKeys.HasKeyword("Const"))
					{
						// Const blocks are always output and need no object setting.
						return new { No = i, Use = true, Keys = loopKeys };
					}
					// 設定物有無の確認
					else
					{
						var type = loopKeys[0].GetMatchEnum<EngineerFileObjectType>(false);
						// keys[0] names the object type; the block is used only when the project
						// has a setting of that type whose Use is set, and no matching setting
						// counts as false.
						var targetObject = Project.Objects.Settings.FirstOrDefault(x => x.Type == type);

						return new { No = i
							, Use = targetObject.GetOrDefault(x => x.Use, false)
							, Keys = loopKeys };
					}
				}) // 出力ありを残す
				.Where(item => item.Use)
				// 要素分ループ
				.SelectMany(item =>
				{
					// 室内機情報のリストをループ
					if (item.Keys.HasKeyword("Indoor", 1))
					{
						// Each block builder receives the same index by value, so row numbering
						// restarts for every block instead of running on across blocks.
						return GetResultDataIndoor(template, index, item.No, item.Keys);
					}

					// 室外機情報のリストをループ
					if (item.Keys.HasKeyword("Outdoor", 1))
					{
						return GetResultDataOutdoor(template, index, item.No, item.Keys);
					}

					// リレーユニット情報（デジタルIOインターフェイス情報）のリストをループ
					if (item.Keys.HasKeyword("Interface", 1))
					{
						return GetResultDataInterface(template, index, item.No, item.Keys);
					}

					// 共通情報（単独）
					if (item.Keys.HasKeyword("Common", 1))
					{
						return GetResultDataCommon(template, index, item.No, item.Keys);
					}

					// 共通情報（繰り返し）
					if (item.Keys.HasKeyword("CommonMulti", 1))
					{
						return GetResultDataCommonMulti(template, index, item.No, item.Keys);
					}

					// コードテキスト情報
					if (item.Keys.HasKeyword("StateText", 1))
					{
						return GetResultDataStateText(template, index, item.No, item.Keys);
					}

					// 定数定義（二重配置の繰り返し）
					if (item.Keys.HasKeyword("Const", 1))
					{
						return GetResultDataConst(template, index, item.No, item.Keys);
					}

					// A block whose keys name none of the kinds above produces no rows.
					return new EngineerFileResultModel[] { };
				});
		}

		/// <summary>
		/// 室内機の明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataIndoor(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			var indoorItems = GetTargetIndoors(keys);

			// 繰り返し部のフィールド数を取得
			int fieldCount = 0;
			// The Field area entry named by the block number gives the number of fields per row; a
			// missing entry gives 0, so each unit yields a row with no items.
			int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString())?.GetOrDefault(x => x.Value), out fieldCount);
			
			// 室内機情報のリストでループ
			return indoorItems.Select(item =>
			{
				var fieldValues = Enumerable.Range(0, fieldCount)
					.Select(f =>
					{
						// Item entries are keyed "block_field"; for example, block 3, field 0 is
						// "3_0".
						FormatEntity field = template.GetTemplate(FormatAreas.Item, string.Format("{0}_{1}", objectNo, f));
						
						if (field == null)
						{
							return string.Empty;
						}

						string[] fieldKeys = field.Values(',');

						// Edge以降で未対応の場合。
						if (CheckInvalidOutput(fieldKeys))
						{
							// A suppressed field still yields an empty string, so the later
							// columns keep their positions.
							return string.Empty;
						}
						
						if (fieldKeys.HasKeyword("StatusCount"))
						{
							if (fieldKeys.HasKeyword("Mode", 1))
							{
								// StatusCount fields output counts taken from the indoor unit's
								// mode settings; VentilationMode and VentilationModeControl call
								// the same count method with true and false.
								return item.ControlLink.Mode.ModeStatusCount().ToString();
							}
							if (fieldKeys.HasKeyword("AirCapacity", 1))
							{
								return item.ControlLink.Mode.AirCapacityStatusCount().ToString();
							}
							if (fieldKeys.HasKeyword("VentilationMode", 1))
							{
								return item.ControlLink.Mode.VentilationModeStatusCount(true).ToString();
							}
							if (fieldKeys.HasKeyword("VentilationModeControl", 1))
							{
								return item.ControlLink.Mode.VentilationModeStatusCount(false).ToString();
							}
							if (fieldKeys.HasKeyword("VentilationFan", 1))
							{
								return item.ControlLink.Mode.VentilationCapacityStatusCount().ToString();
							}
							return string.Empty;
						}
						
						if (fieldKeys.HasKeyword("StatusText"))
						{
							if (fieldKeys.HasKeyword("Mode", 1))
							{
								// keys[2] is a state number; the mode's text-index method maps it
								// to a position in SubValue, and that entry is resolved as a
								// project value key.
								int no = int.Parse(fieldKeys[2]);
								return GetProjectValue(field.SubValue[item.ControlLink.Mode.ModeTextIndex(no)]);
							}
							if (fieldKeys.HasKeyword("AirCapacity", 1))
							{
								int no = int.Parse(fieldKeys[2]);
								return GetProjectValue(field.SubValue[item.ControlLink.Mode.AirCapacityTextIndex(no)]);
							}
							if (fieldKeys.HasKeyword("VentilationMode", 1))
							{
								int no = int.Parse(fieldKeys[2]);
								return GetProjectValue(field.SubValue[item.ControlLink.Mode.VentilationModeTextIndex(no)]);
							}
							if (fieldKeys.HasKeyword("VentilationFan", 1))
							{
								int no = int.Parse(fieldKeys[2]);
								return GetProjectValue(field.SubValue[item.ControlLink.Mode.VentilationCapacityTextIndex(no)]);
							}
							if (fieldKeys.HasKeyword("Indoor", 1))
							{
								// For the Indoor subkind, the indoor property named by keys[2] is
								// read by reflection, converted to int and used directly as the
								// SubValue index.
								object value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(fieldKeys[2], item);
								return GetProjectValue(field.SubValue[Convert.ToInt32(value)]);
							}
							return string.Empty;
						}
						
						if (fieldKeys.HasKeyword("TemperatureLimit"))
						{
							// The mode property named by keys[1] is followed by the suffix in
							// SubValue at the position given by DecimalPointForSetTemperature cast
							// to int.
							return VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(fieldKeys[1], item.ControlLink.Mode).ToString() + field.SubValue[(int)Project.Other.DecimalPointForSetTemperature];
						}
						
						if (fieldKeys.HasKeyword("StateReferenceNo"))
						{
							// The state type comes from the first SubValue of this block's Body
							// entry.
							EngineerFileObjectStatusType type = template.GetTemplate(FormatAreas.Body, objectNo.ToString()).SubValue[0].GetMatchEnum<EngineerFileObjectStatusType>(true);
							IEnumerable<string> values = field.SubValue.Select(v => GetProjectValue(v, item));
							EngineerFileStateTextModel localState = new EngineerFileStateTextModel()
							{
								Type = type,
								Keys = values.Select(x => !string.IsNullOrEmpty(x) ? bool.TryParse(x, out bool flag) ? flag : false : false).ToArray()
							};

							// The first registered pattern with equal items supplies its
							// ReferenceNo, or 0 when none matches, so the StateText block and its
							// numbering block have to run before this block.
							return _statePatterns.FirstOrDefault(x => x.EqualItems(localState)).GetOrDefault(x => x.ReferenceNo, 0).ToString();
						}
						
						return GetFieldValue(field, item);
					});

				// One row per indoor unit; ToArray evaluates all fields of the unit while the row
				// is built.
				return new EngineerFileResultModel()
				{
					Index = index++,
					Type  = EngineerFileResultType.Data,
					Key   = template.FileName,
					Items = fieldValues.ToArray()
				};
			});
		}

		/// <summary>
		/// 対象の室内機リストを取得します。
		/// </summary>
		private IEnumerable<IndoorSetting> GetTargetIndoors(string[] keys)
		{
			// The list starts from every indoor unit of the zone setting.
			IEnumerable<IndoorSetting> indoorItems = Settings.ZoneSetting.GetIndoorList();
			// Only the first filter keyword found, in this order, is applied; keys with none of
			// them, as passed by GetResultDataStateText, keep the full list.
			if (keys.HasKeyword("*OnlyHasMode"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.HasMode());
			}
			else if (keys.HasKeyword("*OnlyHasAirCapacity"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.HasAirCapacity);
			}
			else if (keys.HasKeyword("*OnlyHasFlap"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.AirDirection);
			}
			else if (keys.HasKeyword("*OnlyHasVentilationMode"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.HasVentilationMode);
			}
			else if (keys.HasKeyword("*OnlyHasVentilationFan"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.HasVentilationCapacity);
			}
			else if (keys.HasKeyword("*OnlyHasVentilation"))
			{
				indoorItems = indoorItems.Where(x => x.ControlLink.Mode.VentilationStatus);
			}
			else if (keys.HasKeyword("*OnlyMultiCustom"))
			{
				indoorItems = indoorItems.Where(x => x.IsMulti || x.IsCustom);
			}
			else if (keys.HasKeyword("*OnlyMultiCustomHeatex"))
			{
				indoorItems = indoorItems.Where(x => x.IsMulti || x.IsCustom || x.IsHeatExchanger());
			}
			else if (keys.HasKeyword("*EnableCommunicationObject"))
			{
				// *EnableCommunicationObject keeps all units or none, depending on
				// CommunicationErrorObject.
				indoorItems = Settings.BACnetSetting.CommunicationErrorObject ? indoorItems : new IndoorSetting[] { };
			}

			return indoorItems;
		}

		/// <summary>
		/// 室外機の明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataOutdoor(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			IEnumerable<OutdoorSetting> outdoorItems = Settings.OutdoorSettings;
			
			if (keys.HasKeyword("*EnableCommunicationObject"))
			{
				if (!Settings.BACnetSetting.CommunicationErrorObject)
				{
					// As with indoor units, *EnableCommunicationObject keeps all outdoor units or
					// none.
					outdoorItems = new OutdoorSetting[] { };
				}
			}
			
			// 繰り返し部のフィールド数を取得
			int fieldCount = 0;
			int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString()).GetOrDefault(x => x.Value), out fieldCount);

			// 室外機情報のリストでループ
			return outdoorItems.Select(item =>
			{
				var fieldValues = Enumerable.Range(0, fieldCount).Select(f =>
				{
					FormatEntity field = template.GetTemplate(FormatAreas.Item, string.Format("{0}_{1}", objectNo, f));

					if (field == null)
					{
						return string.Empty;
					}

					string[] fieldKeys = field.Values(',');

					// Edge以降で未対応の場合。
					if (CheckInvalidOutput(fieldKeys))
					{
						return string.Empty;
					}

					// Outdoor fields go straight to GetFieldValue with the outdoor setting as data
					// object; the indoor-only keywords are not handled here.
					return GetFieldValue(field, item);
				});

				return new EngineerFileResultModel()
				{
					Index = index++,
					Type = EngineerFileResultType.Data,
					Key = template.FileName,
					Items = fieldValues.ToArray()
				};
			});
		}

		/// <summary>
		/// リレーユニットの明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataInterface(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			// The rows cover the first DigitalIOCount entries of DigitalIOInterface, in array
			// order.
			IEnumerable<RelayInterface> interfaceItems = Enumerable.Range(0, Settings.BACnetServerSetting.DigitalIOCount).Select(x => Settings.BACnetServerSetting.DigitalIOInterface[x]);
			
			// 繰り返し部のフィールド数を取得
			int fieldCount = 0;
			int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString()).GetOrDefault(x => x.Value), out fieldCount);

			// リレーユニット情報のリストでループ
			return interfaceItems.Select(item =>
			{
				var fieldValues = Enumerable.Range(0, fieldCount).Select(f =>
				{
					FormatEntity field = template.GetTemplate(FormatAreas.Item, string.Format("{0}_{1}", objectNo, f));

					if (field == null)
					{
						return string.Empty;
					}

					string[] fieldKeys = field.Values(',');

					// Edge以降で未対応の場合。
					if (CheckInvalidOutput(fieldKeys))
					{
						return string.Empty;
					}

					return GetFieldValue(field, item);
				});

				return new EngineerFileResultModel()
				{
					Index = index++,
					Type = EngineerFileResultType.Data,
					Key = template.FileName,
					Items = fieldValues.ToArray()
				};
			});
		}

		/// <summary>
		/// 共通情報の明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataCommon(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			// When the block keys are suppressed, the whole row is dropped, and CommonMulti and
			// StateText, which build on this method, then produce nothing.
			if (CheckInvalidOutput(keys))
			{
				return new EngineerFileResultModel[] { };
			}

			// 繰り返し部のフィールド数を取得
			int fieldCount = 0;
			int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString()).GetOrDefault(x => x.Value), out fieldCount);

			var fieldValues = Enumerable.Range(0, fieldCount).Select(f =>
			{
				FormatEntity field = template.GetTemplate(FormatAreas.Item, string.Format("{0}_{1}", objectNo, f));

				if (field == null)
				{
					return string.Empty;
				}

				string[] fieldKeys = field.Values(',');

				// Edge以降で未対応の場合。
				if (CheckInvalidOutput(fieldKeys))
				{
					return string.Empty;
				}

				// Fields are resolved with no data object.
				return GetFieldValue(field);
			});

			return new EngineerFileResultModel[]
			{
				new EngineerFileResultModel()
				{
					// The single row takes the index as given.
					Index = index++,
					Type = EngineerFileResultType.Data,
					Key = template.FileName,
					Items = fieldValues.ToArray()
				}
			};
		}

		/// <summary>
		/// 共通情報（繰り返し）の明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataCommonMulti(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			// 繰り返し情報
			FormatEntity loopInfo = template.GetTemplate(FormatAreas.Body, objectNo.ToString());
			int loopCount = 0;
			// SubValue[0] is a project value key that gives the repetition count; an unreadable
			// value gives 0 repetitions.
			int.TryParse(GetProjectValue(loopInfo.SubValue[0]), out loopCount);

			int offsetValue = 0;
			// SubValue[1] is a literal offset, 0 when not numeric.
			int.TryParse(loopInfo.SubValue[1], out offsetValue);

			// 共通部
			var baseData = GetResultDataCommon(template, index, objectNo, keys).FirstOrDefault();
			if (baseData == null)
			{
				return new EngineerFileResultModel[] { };
			}

			return Enumerable.Range(0, loopCount).Select(i =>
			{
				var values = baseData.Items.Select(x =>
				{
					if (x.Contains("{0}"))
					{
						// With offset 1 and i = 2, an item "AV{0}" becomes "AV3".
						return string.Format(x, i + offsetValue);
					}
					else if (x.EndsWith("++", StringComparison.OrdinalIgnoreCase))
					{
						// With the same numbers, "100++" becomes "103"; ObjectID fields with
						// *AddCount end in "++", so repetitions get consecutive object IDs.
						return (int.Parse(x.TrimEnd('+')) + i + offsetValue).ToString();
					}

					return x;
				});

				return new EngineerFileResultModel()
				{
					Index = baseData.Index + i,
					Type = baseData.Type,
					Key = baseData.Key,
					Items = values.ToArray()
				};
			});
		}

		/// <summary>
		/// 定数定義の明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataConst(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			// 定義の取得
			FormatEntity field = template.GetTemplate(FormatAreas.Field, objectNo.ToString());
			
			// キーワードの取得
			string[] fieldKeys = field?.Values(',') ?? new string[] { };

			// SUBVALUEの場合
			if (fieldKeys.HasKeyword("ConstSubValues"))
			{
				// Under ConstSubValues each SubValue entry is one whole row, split into items by
				// the separator characters.
				return field.SubValue.Select(value =>
				{
					// 区切りでの配列化
					string[] items = value.Split(template.Separator.ToCharArray());

					return new EngineerFileResultModel()
					{
						Index = index++,
						Type = EngineerFileResultType.Data,
						Key = template.FileName,
						Items = items
					};
				});
			}

			// A Field entry without ConstSubValues, or no Field entry at all, gives no rows.
			return new EngineerFileResultModel[] { };
		}

		/// <summary>
		/// ステートテキスト加工データの明細部を生成します。
		/// </summary>
		/// <param name="template"></param>
		/// <param name="index"></param>
		/// <param name="objectNo"></param>
		/// <param name="keys"></param>
		private IEnumerable<EngineerFileResultModel> GetResultDataStateText(TemplateEntity template, int index, int objectNo, string[] keys)
		{
			// 加工CSV用
			if (keys.HasKeyword("*OutputAddPattern"))
			{
				int reference = 0;
				// The Field area value is the first reference number to hand out.
				int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString()).GetOrDefault(x => x.Value), out reference);

				// Only patterns not yet numbered (ReferenceNo < 0) get numbers, one after another.
				// The numbering happens while CreateData enumerates the rows, and it changes the
				// shared pattern objects, so StateReferenceNo lookups in later blocks find them.
				// Each row's Index is its reference number.
				return _statePatterns.Where(item => item.ReferenceNo < 0).Select(item =>
				{
					// 新たに参照NOを登録して出力
					item.SetReferenceNo(reference++);
					// 行追加
					return new EngineerFileResultModel()
					{
						Index = item.ReferenceNo,
						Type = EngineerFileResultType.Data,
						Key = template.FileName,
						Items = item.Items.ToArray()
					};
				});
			}

			// The state text definition row is the block's common row.
			EngineerFileResultModel stateTextDefine = GetResultDataCommon(template, index, objectNo, keys).FirstOrDefault();
			// If the common row was suppressed, the block produces no rows.
			if (stateTextDefine == null)
			{
				return new EngineerFileResultModel[] { };
			}
			// The definition row is indexed by the block number.
			stateTextDefine.Index = objectNo;

			// ステートテキスト定義
			FormatEntity statusDefine = template.GetTemplate(FormatAreas.Body, objectNo.ToString());
			EngineerFileObjectStatusType statusType = statusDefine.SubValue[0].GetMatchEnum<EngineerFileObjectStatusType>(true);
			// With *SetDisableColumn, Body SubValue[1] lists column numbers split by the separator
			// characters, and each must parse as int.
			int[] disableColumns = keys.HasKeyword("*SetDisableColumn") ? statusDefine.SubValue[1].Split(template.Separator.ToCharArray()).Select(x => int.Parse(x)).ToArray() : new int[] { };

			// 結果用
			EngineerFileStateTextModel fullState = new EngineerFileStateTextModel()
			{
				Index = index++,
				Type = statusType,
				Items = stateTextDefine.Items.ToArray()
			};

			// 初期化状態パターンの登録
			fullState.SetInitializeKeys(objectNo + 1, disableColumns);

			// ステートテキストパターン
			List<EngineerFileStateTextModel> localPatterns = new List<EngineerFileStateTextModel>() { fullState };

			// 明細部のフィールド数を取得
			int fieldCount = 0;
			// The block's field count comes from the same Field entry that also feeds
			// GetResultDataCommon.
			int.TryParse(template.GetTemplate(FormatAreas.Field, objectNo.ToString()).GetOrDefault(x => x.Value), out fieldCount);

			// Every indoor unit is checked, unfiltered, because the keys are empty.
			GetTargetIndoors(new string[] { }).Iterate(item =>
			{
				// 表示プロパティの取得
				var fieldValues = Enumerable.Range(0, fieldCount).Select(f =>
				{
					FormatEntity field = template.GetTemplate(FormatAreas.Item, string.Format("{0}_{1}", objectNo, f));

					if (field == null)
					{
						return new { Text = string.Empty, Key = false };
					}

					// 共通部分
					if (!field.Values(',').HasKeyword("*MakeAddPattern"))
					{
						// Fields without *MakeAddPattern take SubValue[0]'s value for every unit
						// and do not act as keys.
						return new { Text = GetProjectValue(field.SubValue[0]), Key = false };
					}

					// 切り替え部分
					bool flag = bool.Parse(GetProjectValue(field.SubValue[2], item));
					// For switching fields, SubValue[2] is evaluated against the unit and must
					// read "True" or "False"; the flag picks SubValue[0] or SubValue[1] and is
					// recorded as the key.
					return new { Text = flag ? GetProjectValue(field.SubValue[0]) : GetProjectValue(field.SubValue[1]), Key = flag };
				}).ToArray();

				// 取得した値の取得
				EngineerFileStateTextModel local = new EngineerFileStateTextModel()
				{
					Index = -1,
					Type = statusType,
					Items = fieldValues.Select(x => x.Text).ToArray(),
					Keys = fieldValues.Select(x => x.Key).ToArray()
				};

				// 本体を除いた、異なる内容でかつ登録されていない内容に限り加える。
				if (local.Keys.Any(x => x) &&
					localPatterns.All(p => !p.EqualItems(local)) &&
					_statePatterns.All(s => !s.EqualItems(local)))
				{
					// A unit's pattern is kept only when at least one key is true and it differs
					// from every pattern of this block and every registered one. Its Index is its
					// position in the block's list, so fullState is 0 and the first variant is 1.
					local.Index = localPatterns.Count;
					// After the loop, any registered pattern equal to fullState is replaced by
					// this block's list, and only the definition row is returned; the variants
					// reach a file only through an *OutputAddPattern block.
					localPatterns.Add(local);
				}
			});

			// 結果側に登録
			_statePatterns = _statePatterns.Where(s => !s.EqualItems(fullState)).Concat(localPatterns).ToArray();
			
			// 本体のみ出力する。
			return new EngineerFileResultModel[] { stateTextDefine };
		}

		#endregion

		#region [内部メソッド] 値の取得

		/// <summary>
		/// 出力の不可のキーのチェックを行います。
		/// </summary>
		/// <param name="keys"></param>
		/// <returns></returns>
		private bool CheckInvalidOutput(string[] keys)
		{
			// ヘッダー誤差補正
			if (keys.HasKeyword("*HasHeaderErrataType2") && Project.Other.IsNotHeaderErrataType2)
			{
				// Each *Has flag suppresses output when the matching project option or IO function
				// is absent; the first match returns true.
				return true;
			}

			// AIO値3点警報
			if (keys.HasKeyword("*HasOutputLimitAIO") && !Project.Other.HighLowLimitForAIO)
			{
				return true;
			}
			
			// 火災信号
			if (keys.HasKeyword("*HasFireAlarm") && !Settings.HasIoFunction(IOFunctions.FireAlarm))
			{
				return true;
			}
			
			// 停電警報
			if (keys.HasKeyword("*HasPowerOutage") && !Settings.HasIoFunction(IOFunctions.PowerOutage))
			{
				return true;
			}
			
			// 専用電源入力
			if (keys.HasKeyword("*HasPrivatePower") && !Settings.HasIoFunction(IOFunctions.PrivatePowerGeneration))
			{
				return true;
			}
			
			// 警備
			if (keys.HasKeyword("*HasSecurity") && !Settings.HasIoFunction(IOFunctions.Security))
			{
				return true;
			}

			// Keys without any of these flags are never suppressed.
			return false;
		}

		/// <summary>
		/// 指定された書式の値を取得します。
		/// </summary>
		/// <param name="field">項目情報</param>
		/// <param name="dataObject">データ情報</param>
		/// <returns></returns>
		private string GetFieldValue(FormatEntity field, object dataObject = null)
		{
			if (field == null)
			{
				// A missing field gives an empty value.
				return string.Empty;
			}

			// key: 取得情報
			// 定数
			string[] keys = field.Values(',');
			// Keywords are tested in this order, and the first one found decides the value.
			if (keys.HasKeyword("Const"))
			{
				return keys[1];
			}

			// subValue定数
			if (keys.HasKeyword("ConstSubValue"))
			{
				return field.SubValue[0];
			}

			// ビットシフト型
			if (keys.HasKeyword("ObjectID"))
			{
				int type = int.Parse(keys[1]);
				int no = int.Parse(keys[2]);
				int device = (field.SubValue.Count > 0) ? int.Parse(GetProjectValue(field.SubValue[0], dataObject)) : 0;
				string addCount = keys.HasKeyword("*AddCount") ? "++" : string.Empty;

				// The object ID packs type, device and number; for type 2, device 5 and number 3:
				// 2<<22 = 8388608, 5<<8 = 1280, total 8389891, or "8389891++" with *AddCount.
				string value = (((type << 22) + (device << 8) + no)).ToString() + addCount;

				// フォーマット付き
				if (keys.HasKeyword("*SetFormat"))
				{
					// With *SetFormat, SubValue[1] is a format string that receives the ID text as
					// {0}.
					return string.Format(field.SubValue[1], value);
				}

				return value;
			}

			// オブジェクト名
			if (keys.HasKeyword("ObjectName"))
			{
				var values = field.SubValue.Select(v => GetProjectValue(v, dataObject));

				string joinValue = keys[1];
				// Each SubValue is resolved against the data object, and the results are joined
				// with keys[1] between them.
				return string.Join(joinValue, values.ToArray());
			}

			// 通知クラス
			if (keys.HasKeyword("NotificationClass"))
			{
                int no = int.Parse(keys[1]);
                int offset = int.Parse(keys[2]);
                int device = (field.SubValue.Count > 0) ? int.Parse(GetProjectValue(field.SubValue[0], dataObject)) : 0;
				
				// For number 1, device 5 and offset 10: 1 + 1280 + 10 = 1291.
				return ((no + (device << 8) + offset)).ToString();
			}

			// 取得装置NO
			if (keys.HasKeyword("AddDeviceNo"))
			{
                // keys[1] plus the project's device number, for example 100 and 3 give 103.
                return (int.Parse(keys[1]) + Project.DeviceNo).ToString();
			}
			
			// プロパティ取得
            if (keys.HasKeyword("GetProperty"))
            {
                return (GetProjectValue(field.SubValue[0], dataObject));
            }

			// プロパティ変換
			if (keys.HasKeyword("PropertyBehavior"))
			{
				// keys[1] and keys[2] form the key pair for GetProjectValue, and the field's
				// Behavior then rewrites the result using SubValue.
				string result = GetProjectValue(new string[] { keys[1], keys[2] }, dataObject);
				ManufactureParameter(field.Behavior, ref result, field.SubValue);
				return result;
			}

			// A field with none of these keywords yields an empty string.
			return string.Empty;
        }

        /// <summary>
        /// 指定されたキーの値を取得します。
        /// </summary>
        /// <param name="keyString">キー情報</param>
		/// <param name="dataObject">データ情報</param>
        /// <returns></returns>
        private string GetProjectValue(string keyString, object dataObject = null)
        {
            // Splits a comma-separated key string; for example, "ImportOther,X" reads property X
            // of Project.Other.
            string[] keys = keyString.Split(',');
			return GetProjectValue(keys, dataObject);
		}

		/// <summary>
		/// 指定されたキーの値を取得します。
		/// </summary>
		/// <param name="keys">キー情報</param>
		/// <param name="dataObject">データ情報</param>
		/// <returns></returns>
		private string GetProjectValue(string[] keys, object dataObject = null)
		{
			// The value stays null when no source keyword matches, and the method then returns
			// null.
			object value = null;

			// 文字列
			if (keys.HasKeyword("Const"))
			{
				value = keys[1];
			}

			// データオブジェクト
			else if (keys.HasKeyword("SetObject"))
			{
				// SetObject outputs the data object itself through ToString.
				value = dataObject;
			}

			// 指定データオブジェクトから取得
			else if (keys.HasKeyword("DataObject"))
			{
				value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(keys[1], dataObject);
			}

			// 室内機の場合
			else if (keys.HasKeyword("IndoorMode"))
			{
				// IndoorMode and IndoorIsNotGeneral cast the data object to IndoorSetting.
				IndoorSetting indoor = (IndoorSetting)dataObject;
				value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(keys[1], indoor.ControlLink.Mode);
			}

			// 室内機の場合（定格マルチまたはカスタムか）
			else if (keys.HasKeyword("IndoorIsNotGeneral"))
			{
				IndoorSetting indoor = (IndoorSetting)dataObject;
				value = indoor.IsMulti || indoor.IsCustom;
			}

			// システム項目から取得
			else if (keys.HasKeyword("SystemSetting"))
			{
				value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(keys[1], Settings.SystemSetting);
			}

			// オブジェクト名
			else if (keys.HasKeyword("ImportObjectName"))
			{
				var type = keys[1].GetMatchEnum<EngineerFileObjectType>(false);
				// The Text of the project's object setting for the named type, or the default when
				// there is none.
				value = Project.Objects.Settings.FirstOrDefault(x => x.Type == type).GetOrDefault(x => x.Text);
			}

			// ステータス
			else if (keys.HasKeyword("ImportObjectStatus"))
			{
				var type = keys[1].GetMatchEnum<EngineerFileObjectStatusType>(false);
				var no = int.Parse(keys[2]);

				// Matches on both object type and status number from keys[2].
				value = Project.ObjectStatuses.Settings.FirstOrDefault(x => x.ObjectType == type && x.StatusNo == no).GetOrDefault(x => x.Text);
			}

			// その他
			else if (keys.HasKeyword("ImportOther"))
			{
				value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(keys[1], Project.Other);
			}

			// プロジェクト情報
			else if (keys.HasKeyword("ImportProject"))
			{
				value = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(keys[1], Project);
			}

			// 以下変換処理
			if (keys.HasKeyword("*ZeroPadLeft3"))
			{
				// Applied after any source: "7" becomes "007", "1234" stays unchanged and null
				// stays null.
				value = value?.ToString().PadLeft(3, '0');
			}

			return value?.ToString();
		}

		/// <summary>
		/// 探す文字と置き換え文字を取得します。
		/// </summary>
		/// <param name="key"></param>
		/// <param name="value"></param>
		/// <param name="subValue"></param>
		private void ManufactureParameter(string key, ref string value, List<string> subValue)
		{
			// 指定インデックスでの取得
			if (key.IsKeyword("SelectIndex"))
			{
				int pos = -1;
				// SelectIndex treats the value as an index into subValue; "1" with [A, B, C] gives
				// "B", while negative, too large or non-numeric values leave it unchanged.
				if (int.TryParse(value, out pos))
				{
                    if (pos >= 0 && subValue.Count > pos)
                    {
                        value = subValue[pos];
                        return;
                    }
				}
			}
			// 指定キーのときそのデータ名を取得
			else if (key.IsKeyword("Select"))
			{
				string search = value;
				var list = subValue.Select(v =>
				{
					var data = v.Split(',');
					return new
					{
						Key = data[0],
						Value = data[1]
					};
				});

				// Select reads entries of the form "key,value" and matches the key with exact,
				// case-sensitive Equals; ["0,Off", "1,On"] with "1" gives "On", and no match
				// leaves the value unchanged.
				var target = list.FirstOrDefault(x => x.Key.Equals(search));
				value = target != null ? target.Value : value;
			}
			else if (key.IsKeyword("SelectElse"))
			{
				string elseValue = value;
				string search = value;
				var list = subValue.Select(v =>
				{
					var data = v.Split(',');
					if (data[0].IsKeyword("Else"))
					{
						// elseValue is set inside the lazy projection, only while FirstOrDefault
						// walks the list; when no key matches, every entry is visited, so an Else
						// entry anywhere is picked up.
						elseValue = data[1];
					}
					return new
					{
						Key = data[0],
						Value = data[1]
					};
				});

				var target = list.FirstOrDefault(x => x.Key.Equals(search));
				// Without a match or an Else entry, the original value is kept.
				value = (target != null) ? target.Value : elseValue;
			}
		}

		#endregion

		#region [内部メソッド] データ出力

		/// <summary>
		/// 生成したデータを出力します。
		/// </summary>
		/// <param name="template"></param>
		private void OutputResult(TemplateEntity template)
		{
			// 出力ファイル名の取得
			SetEncode(template);
			// template.FileName names a property of Project.Common whose value is the output file
			// name; the same string also selects the rows to write.
			string fileName = VALRIVIA.Framework.Util.ReflectionUtils.GetPropertyValue(template.FileName, Project.Common).ToString();
			// The file is placed in the project's CSV output directory.
			string filepath = Path.Combine(Project.Common.OutputCsvFilesDirectory, fileName);

			// 区切り文字の取得
			FormatEntity field = template.GetTemplate(FormatAreas.Value);
			// The separator comes from the Value area through GetFieldValue, for example from a
			// Const entry.
			string separator = GetFieldValue(field);

			// 出力ファイルの取得
			using (var writer = new StreamWriter(filepath, false, Encoding))
			{
				// The file is overwritten, and rows are written in Results order.
				Results.Where(x => x.Key.IsKeyword(template.FileName))
					.Iterate(x =>
					{
						writer.WriteLine(string.Join(separator, x.Items));
					});
			}
		}

		/// <summary>
		/// データ出力時のエンコードをを設定します。
		/// </summary>
		private void SetEncode(TemplateEntity template)
		{
			// Encoding keeps the encoding of the last output template written.
			Encoding = template.Encoding;
			// StreamWriter writes the encoding's preamble, so UTF-8 is swapped for an instance
			// without a BOM; other encodings are used as they are.
			if (Encoding is UTF8Encoding)
			{
				// UTF8Encodingの使用時、BOMの有無を設定するにはこのやり方しかない・・・。
				Encoding = new UTF8Encoding(false);
			}
		}

		#endregion

		#endregion
	}
}
