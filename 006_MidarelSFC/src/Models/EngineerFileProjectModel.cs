/*
 * Holds an engineer-file project: four setting groups (object names, object status texts, other
 * output options and common settings) that are serialized to and from an XML project file, plus
 * helper models for state texts, output rows and a read error. Initialize fills every group with
 * defaults and, when given a path, writes the file at once. SaveFile and LoadFile then keep
 * FilePath matched to the file last written or read, and ReadFile swaps in the groups of a
 * separately deserialized instance. Common.ImportSetting loads a BACnet setting file, and
 * CanOutputCsv and DeviceNo depend on that import having succeeded, since the loaded setting is
 * marked XmlIgnore.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    ///     共通オブジェクトです。
    /// </summary>
    public class EngineerFileObjectItemModel
    {
        /// <summary>
        ///     タイプを取得、または設定します。
        /// </summary>
        [XmlAttribute]
        [DefaultValue(EngineerFileObjectType.None)]
        public EngineerFileObjectType Type { get; set; }

        /// <summary>
        ///     使用するか、を取得、または設定します。
        /// </summary>
        [XmlAttribute]
        [DefaultValue(false)]
        public bool Use { get; set; }

        /// <summary>
        ///     出力する文字列を取得、または設定します。
        /// </summary>
        [XmlAttribute]
        [DefaultValue("")]
        public string Text { get; set; }
    }

    /// <summary>
    ///     EngineerFile用プロジェクトです。
    /// </summary>
    public class EngineerFileProjectModel
    {
        /// <summary>
        ///     Projectファイルのパスを取得します。
        /// </summary>
        [XmlIgnore]
        public string FilePath { get; private set; }

        /// <summary>
        ///     ファイルを作成しているか、を取得します。
        /// </summary>
        [XmlIgnore]
        public bool HasProject => !string.IsNullOrEmpty(FilePath);

        /// <summary>
        ///     プロジェクトファイル名を取得します。
        /// </summary>
        [XmlIgnore]
        public string ProjectFileName => Path.GetFileName(FilePath);

        /// <summary>
        ///     プロジェクトファイルの格納場所を取得します。
        /// </summary>
        [XmlIgnore]
        public string ProjectFileDirectory
            => (HasProject)
                   ? Path.GetDirectoryName(FilePath)
                   : string.Empty;

        /// <summary>
        ///     CSV出力が可能かどうか、を取得します。
        /// </summary>
        [XmlIgnore]
        public bool CanOutputCsv => Common.BACnetSetting != null;

        /// <summary>
        ///     IPアドレスがDevice No（Device Instance Number）になるように変換します。
        /// </summary>
        [XmlIgnore]
        public int DeviceNo
        {
            // Derives the device instance number from the imported BACnet setting. A result of -1
            // means it cannot be derived.
            get
            {
                // -1 when no BACnet setting has been imported.
                if (!CanOutputCsv)
                {
                    return -1;
                }

                // Non-null because of the CanOutputCsv check just above.
                var bacnetSetting = Common.BACnetSetting!;
                // Stays 0 for any DeviceInstanceNumber value not handled by a case below, since
                // the switch has no default.
                var number        = 0;

                switch (bacnetSetting.BACnetSetting.DeviceInstanceNumber)
                {
                    // IPアドレスで指定する場合
                    case DeviceInstanceNumberTypes.Low1byte:
                    // Both IP-based modes share the parsing. Low2byte additionally adds the third
                    // octet.
                    case DeviceInstanceNumberTypes.Low2byte:
                    {
                        // Guards the Split and int.Parse below, which index the fourth and third
                        // dot-separated parts. An address failing the check yields -1.
                        if (!StringUtility.CheckValidIpAddress(bacnetSetting.BACnetServerSetting.IPAddress))
                        {
                            return -1;
                        }

                        var ipAddress = bacnetSetting.BACnetServerSetting.IPAddress.Split('.');
                        number = int.Parse(ipAddress[3]);
                        if (bacnetSetting.BACnetSetting.DeviceInstanceNumber == DeviceInstanceNumberTypes.Low2byte)
                        {
                            // The third octet is shifted into the upper byte: 25 + (10 << 8) = 25
                            // + 2560 = 2585.
                            number += int.Parse(ipAddress[2]) << 8;
                        }

                        break;
                    }

                    // 手動設定する場合
                    case DeviceInstanceNumberTypes.UserSetting:
                        // Manual mode uses the configured number unchanged, with no IP address
                        // check.
                        number = bacnetSetting.BACnetSetting.InstanceNumberSetting;
                        break;
                }

                return number;
            }
        }

        /// <summary>
        ///     Device No（Device Instance Number）の桁数に合わせた文字列を取得します。
        /// </summary>
        [XmlIgnore]
        public string DeviceNoString => DeviceNo.ToString().PadLeft(Other.DeviceNumberLength, '0');

        /// <summary>
        ///     オブジェクト設定を行います。
        /// </summary>
        public EngineerFileObjectModel Objects { get; set; } = new EngineerFileObjectModel();

        /// <summary>
        ///     オブジェクトステータス設定を行います。
        /// </summary>
        public EngineerFileObjectStatusModel ObjectStatuses { get; set; } = new EngineerFileObjectStatusModel();

        /// <summary>
        ///     その他の設定を行います。
        /// </summary>
        public EngineerFileOtherModel Other { get; set; } = new EngineerFileOtherModel();

        /// <summary>
        ///     共通設定を行います。
        /// </summary>
        public EngineerFileCommonModel Common { get; set; } = new EngineerFileCommonModel();

        /// <summary>
        ///     初期化します。
        /// </summary>
        public void Initialize(MessageManager messageManager, string newFilePath = "")
        {
            // Each group rebuilds its defaults. The object, status and other groups take their
            // display texts from messageManager, and the common group clears any imported BACnet
            // setting.
            Objects.Initialize(messageManager);
            ObjectStatuses.Initialize(messageManager);
            Other.Initialize(messageManager);
            Common.Initialize();

            // An empty path leaves the project without a file (HasProject false) until SaveFile is
            // given a path.
            FilePath = newFilePath;

            if (string.IsNullOrEmpty(FilePath))
            {
                return;
            }

            // The defaults are written immediately, so a new project given a path exists on disk
            // before any editing.
            WriteFile();
        }

        /// <summary>
        ///     ファイルに書き込みます。
        /// </summary>
        public void SaveFile(string newFilePath = "")
        {
            // An empty argument saves to the current path. A non-empty one becomes the project's
            // path before writing.
            if (!string.IsNullOrEmpty(newFilePath))
            {
                FilePath = newFilePath;
            }

            WriteFile();
        }

        /// <summary>
        ///     xmlファイルを読み込みます。
        /// </summary>
        public void LoadFile(string newFilePath)
        {
            // The path is set only after the file was read, so a file that cannot be read leaves
            // the open project and its path as they were.
            ReadFile(newFilePath);

            FilePath = newFilePath;
        }

        /// <summary>
        ///     ファイルに書き込みます。
        /// </summary>
        private void WriteFile()
        {
            // Serializes this whole instance to FilePath. Members marked XmlIgnore, such as
            // FilePath and the derived properties, are not part of the XML mapping.
            var writer = new GenericXmlSerializer<EngineerFileProjectModel>();
            writer.WriteObject(FilePath, this);
        }

        /// <summary>
        ///     ファイルを読み込みます。
        /// </summary>
        private void ReadFile(string filePath)
        {
            // Deserializes into a separate instance, so this project changes only after the read
            // has succeeded.
            var reader = new GenericXmlSerializer<EngineerFileProjectModel>();
            var data   = reader.ReadObject(filePath);

            // A missing, unreadable or foreign file reads as null.
            if (data == null)
            {
                // The path is used as the exception message.
                throw new InvalidDataException(filePath);
            }

            // Replaces the four groups wholesale with the loaded objects. The previously imported
            // BACnetSetting goes with the old Common object, so CanOutputCsv then depends on the
            // loaded Common.
            Objects         = data.Objects;
            ObjectStatuses  = data.ObjectStatuses;
            Other           = data.Other;
            Common          = data.Common;
        }
    }

    #region Objectにかかわる情報

    /// <summary>
    ///     共通オブジェクトです。
    /// </summary>
    public class EngineerFileObjectModel
    {
        /// <summary>
        ///     オブジェクトタイプを取得、または設定を行います。
        /// </summary>
        [XmlArrayItem("Object", typeof(EngineerFileObjectItemModel))]
        public EngineerFileObjectItemModel[] Settings { get; set; }

        /// <summary>
        ///     PSCのタイプ設定を初期化します。
        /// </summary>
        public void Initialize(MessageManager messageManager)
            => Settings = Enum.GetValues(typeof(EngineerFileObjectType))
                                .Cast<EngineerFileObjectType>()
                                .Where(e => e != EngineerFileObjectType.None)
                                .Select(e => new EngineerFileObjectItemModel
                                             {
                                                 Type = e,
                                                 Text = messageManager.GetMessage(e.DefaultID())
                                             })
                                .ToArray();
    }

    /// <summary>
    ///     オブジェクトステータスです。
    /// </summary>
    public class EngineerFileObjectStatusItemModel
    {
        /// <summary>
        ///     PSCで使用するタイプを取得、または設定を行います。
        /// </summary>
        [XmlAttribute("Object")]
        [DefaultValue(EngineerFileObjectStatusType.None)]
        public EngineerFileObjectStatusType ObjectType { get; set; }

        /// <summary>
        ///     Noを取得、または設定を行います。
        /// </summary>
        [XmlAttribute("No")]
        [DefaultValue(0)]
        public int StatusNo { get; set; }

        /// <summary>
        ///     出力する文字列を取得、または設定します。
        /// </summary>
        [XmlAttribute]
        [DefaultValue("")]
        public string Text { get; set; }

        /// <summary>
        ///     ステータス名の番号を取得します。
        /// </summary>
        public int StatusNameNo()
        {
            // Returns the status number negated for the negative-logic types listed here, so an
            // Alarm status with StatusNo 2 gives -2. Every other type returns it unchanged.
            switch (ObjectType)
            {
                // 負論理
                case EngineerFileObjectStatusType.Alarm:
                case EngineerFileObjectStatusType.OperationStatus:
                case EngineerFileObjectStatusType.FilterSign:
                case EngineerFileObjectStatusType.FilterSignReset:
                case EngineerFileObjectStatusType.VentilationStatus:
                case EngineerFileObjectStatusType.OutdoorReduceNoiseAtNightTime:
                case EngineerFileObjectStatusType.FireRestoration:
                case EngineerFileObjectStatusType.PowerRestoration:
                case EngineerFileObjectStatusType.CommunicationError:
                    return StatusNo * -1;

                // 正論理
                default:
                    return StatusNo;
            }
        }
    }

    /// <summary>
    ///     共通オブジェクトです。
    /// </summary>
    public class EngineerFileObjectStatusModel
    {
        /// <summary>
        ///     オブジェクトステータスを取得、または設定を行います。
        /// </summary>
        [XmlArrayItem("Status", typeof(EngineerFileObjectStatusItemModel))]
        public EngineerFileObjectStatusItemModel[]? Settings { get; set; }

        /// <summary>
        ///     PSCのタイプ設定を初期化します。
        /// </summary>
        public void Initialize(MessageManager messageManager)
            => Settings = Enum.GetValues(typeof(EngineerFileObjectStatusType))
                                .Cast<EngineerFileObjectStatusType>()
                                .SelectMany(e => Enumerable.Range(1, e.StatusLength())
                                                    .Select(i => new EngineerFileObjectStatusItemModel
                                                                 {
                                                                     ObjectType = e,
                                                                     StatusNo   = i,
                                                                     Text       = messageManager.GetMessage(e.DefaultID(i))
                                                                 }))
                                .ToArray();
    }

    #endregion

    #region Otherにかかわる情報

    /// <summary>
    ///     その他の設定項目です。
    /// </summary>
    public class EngineerFileOtherModel
    {
        /// <summary>
        ///     ヘッダパターンを取得、または設定を行います。
        /// </summary>
        [DefaultValue(EngineerFileHeaderType.Standard)]
        public EngineerFileHeaderType HeaderPattern { get; set; }

        /// <summary>
        ///     非対応機能を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string NoSupportText { get; set; }

        /// <summary>
        ///     Object ##方式Scheduleを取得、または設定を行います。
        /// </summary>
        [DefaultValue(0)]
        public int ScheduleCount { get; set; }

        /// <summary>
        ///     Object ##方式Calendarを取得、または設定を行います。
        /// </summary>
        [DefaultValue(0)]
        public int CalendarCount { get; set; }

        /// <summary>
        ///     AIOのみHiももLoLimitを取得、または設定を行います。
        /// </summary>
        [DefaultValue(false)]
        public bool HighLowLimitForAIO { get; set; }

        /// <summary>
        ///     デバイス番号桁数を取得、または設定を行います。
        /// </summary>
        [DefaultValue(0)]
        public int DeviceNumberLength { get; set; }

        /// <summary>
        ///     設定温度小数点以下出力を取得、または設定を行います。
        /// </summary>
        [DefaultValue(EngineerFileTemperaturePointType.None)]
        public EngineerFileTemperaturePointType DecimalPointForSetTemperature { get; set; }

        /// <summary>
        ///     CSVファイル出力時の区切り文字を取得、または設定を行います。
        /// </summary>
        [DefaultValue(EngineerFileSeparateCharType.Comma)]
        public EngineerFileSeparateCharType CsvSeparator { get; set; }

        /// <summary>
        ///     作成日の入力を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string Date { get; set; }

        /// <summary>
        ///     作成者の入力を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string Author { get; set; }

        /// <summary>
        ///     エラータタイプ2以外か、を取得します。
        /// </summary>
        public bool IsNotHeaderErrataType2 => HeaderPattern != EngineerFileHeaderType.ErrataType2;

        /// <summary>
        ///     初期化します。
        /// </summary>
        public void Initialize(MessageManager messageManager)
        {
            // Several starting values differ from the DefaultValue attributes above: ScheduleCount
            // is 150 against 0, DeviceNumberLength 7 against 0, and DecimalPointForSetTemperature
            // OnlyAI against None. The attributes describe a freshly constructed object, not a
            // project after Initialize.
            HeaderPattern                  = EngineerFileHeaderType.Standard;
            // The not-supported text comes from the message table, so it follows the
            // messageManager passed in.
            NoSupportText                  = messageManager.GetMessage(MessageID.NotSupportFunctionName);
            ScheduleCount                  = 150;
            CalendarCount                  = 450;
            HighLowLimitForAIO             = false;
            // Width used by DeviceNoString: with 7, device number 2585 becomes "0002585".
            DeviceNumberLength             = 7;
            DecimalPointForSetTemperature  = EngineerFileTemperaturePointType.OnlyAI;
            CsvSeparator                   = EngineerFileSeparateCharType.Comma;
            Date                           = string.Empty;
            Author                         = string.Empty;
        }
    }

    #endregion

    #region Commonにかかわる情報

    /// <summary>
    ///     共通設定です。
    /// </summary>
    public class EngineerFileCommonModel
    {
        /// <summary>
        ///     BACnetアドレス変換ツールで作成したファイルパスを取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string ImportFilePath { get; set; }

        /// <summary>
        ///     CSVの出力先を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string OutputCsvFilesDirectory { get; set; }

        /// <summary>
        ///     制御仕様のバージョンを取得、または設定を行います。
        /// </summary>
        [DefaultValue(0)]
        public int FileRevisionNo { get; set; }

        /// <summary>
        ///     EDEオブジェクトファイル名を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string EdeFileName { get; set; }

        /// <summary>
        ///     StateTextsオブジェクトファイル名を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string StateTextsFileName { get; set; }

        /// <summary>
        ///     Unitsオブジェクトファイル名を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string UnitsFileName { get; set; }

        /// <summary>
        ///     ObjTypesオブジェクトファイル名を取得、または設定を行います。
        /// </summary>
        [DefaultValue("")]
        public string ObjectTypeFileName { get; set; }

        /// <summary>
        ///     BACnetアドレス変換ツールで作成したファイルから読み込んだBACnet設定を取得します。
        /// </summary>
        [XmlIgnore]
        public Settings? BACnetSetting { get; private set; }

        /// <summary>
        ///     読み込んだBACnet設定の機種情報を取得します。null while no setting is imported or its
        ///     model is not known.
        /// </summary>
        [XmlIgnore]
        public Entity.SystemModelDefault? SystemDefault
            => BACnetSetting == null ? null : new Manager.SystemModelDefaultManager().GetSystemModelDefault(BACnetSetting.SystemType, BACnetSetting.SystemModelNo, false);

        /// <summary>
        ///     IeiejファイルNoを取得、または設定を行います。
        /// </summary>
        [XmlIgnore]
        public string IeiejFileName { get; set; }

        /// <summary>
        ///     初期化します。
        /// </summary>
        public void Initialize()
        {
            // Clears the paths and restores the default CSV file names used for output.
            ImportFilePath              = string.Empty;
            OutputCsvFilesDirectory     = string.Empty;
            FileRevisionNo              = 0;
            EdeFileName                 = "EDE.csv";
            StateTextsFileName          = "StateTexts.csv";
            UnitsFileName               = "Units.csv";
            ObjectTypeFileName          = "ObjTypes.csv";
            // Clearing the imported setting makes CanOutputCsv false and DeviceNo -1 until
            // ImportSetting succeeds.
            BACnetSetting               = null;
            IeiejFileName               = string.Empty;
        }

        /// <summary>
        ///     ファイルに書き込まれている情報を読み込みます。
        /// </summary>
        public void ImportSetting()
        {
            // Cleared first, so an empty path or any failure below leaves no imported setting and
            // CanOutputCsv false.
            BACnetSetting = null;

            if (string.IsNullOrEmpty(ImportFilePath))
            {
                // With no import file configured it returns quietly, and nothing is imported.
                return;
            }

            // A null result means the file could not be read or deserialized.
            var setting = new Manager.SettingManager().Read(ImportFilePath);

            if (setting is null)
            {
                // ファイルの読み込みに失敗した場合（XMLに対応していないはデシリアライズ失敗していると思われる）
                ImportFilePath = string.Empty;
                // The path is cleared before throwing, so the failed file is not kept as the
                // import path. The exception carries only the message ID.
                throw new ReadSettingFileException(MessageID.LoadSettingFileFailed);
            }

            if (!setting.ValidEngineerFile())
            {
                // BACnetアドレス変換ツールのバージョンが制御仕様ファイルと不一致
                ImportFilePath = string.Empty;
                // The same handling applies when the file was read but fails the engineer-file
                // validity check.
                throw new ReadSettingFileException(MessageID.InvalidBACnetAddressConvertionToolVersin);
            }

            // Stored only after both checks pass.
            BACnetSetting = setting;
        }
    }

    #endregion

    /// <summary>
    ///     State_texts設定を保持します。
    /// </summary>
    [DebuggerDisplay("Index：{Index} Type：{Type} ReferenceNo：{ReferenceNo} Length：{Items.Length}")]
    public class EngineerFileStateTextModel
    {
        /// <summary>
        ///     該当するIndexを取得、または設定を行います。
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        ///     タイプを取得、または設定を行います。ここで指定したタイプのセルを探してReferenceNoで示す場所に値を設定します。
        /// </summary>
        public EngineerFileObjectStatusType Type { get; set; }

        /// <summary>
        ///     過去出力分のKeyと同一の並びか、を取得します。
        /// </summary>
        public bool EqualItems(EngineerFileStateTextModel target)
            => Type == target.Type && Keys.SequenceEqual(target.Keys);

        /// <summary>
        ///     リファレンス値と有効無効を格納します。
        /// </summary>
        public int ReferenceNo { get; private set; } = -1;

        /// <summary>
        ///     State_texts情報を取得、または設定を行います。
        /// </summary>
        public string[] Items { get; set; } = new string[0];

        /// <summary>
        ///     有効（true）、無効（false）を取得、または設定を行います。
        /// </summary>
        public bool[] Keys { get; set; } = new bool[0];

        /// <summary>
        ///     指定された番号にリファレンス値を設定します。
        /// </summary>
        public void SetReferenceNo(int newNo)
        {
            // Column 0 of the row holds the reference number. It is written into Items[0] and
            // Keys[0] is cleared, so the reference value never counts in EqualItems, and rows
            // differing only in reference number still compare equal.
            ReferenceNo = newNo;

            // Empty arrays, which is the initial state, are skipped, so calling this before Items
            // or Keys is filled only sets ReferenceNo.
            if (Items.Any())
            {
                Items[0] = ReferenceNo.ToString();
            }

            if (Keys.Any())
            {
                Keys[0] = false;
            }
        }

        /// <summary>
        ///     Stateテキストが出力されているかどうかを示す値に変換します。
        /// </summary>
        public void SetInitializeKeys(int newNo, int[] disableColumns)
        {
            // Marks each column that has text as enabled. Keys gets the same length as Items.
            Keys = Items
                    .Select(x => !string.IsNullOrEmpty(x))
                    .ToArray();

            // The listed columns are forced off even when they hold text. Each index must be below
            // Items.Length, or the array write throws.
            disableColumns
                .Iterate(i => { Keys[i] = false; });

            // Runs last, so column 0 ends up holding the reference number and disabled, whatever
            // its original text. Example: Items {"a","On","","Off"} with disableColumns {3} and
            // newNo 5 gives Keys {false,true,false,false} and Items[0] "5".
            SetReferenceNo(newNo);
        }
    }

    /// <summary>
    ///     出力結果を格納します。
    /// </summary>
    [DebuggerDisplay("Index：{Index} Type：{Type} Key：{Key} Length：{Items.Length}")]
    public class EngineerFileResultModel
    {
        /// <summary>
        ///     該当するIndexを取得、または設定を行います。
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        ///     タイプを取得、または設定を行います。
        /// </summary>
        public EngineerFileResultType Type { get; set; }

        /// <summary>
        ///     Edeの先頭に出力するKeyを取得、または設定を行います。
        /// </summary>
        public string Key { get; set; }

        /// <summary>
        ///     State_texts情報を取得、または設定を行います。
        /// </summary>
        public string[] Items { get; set; }
    }

    /// <summary>
    ///     制御仕様書読み込み処理で利用される例外です。
    /// </summary>
    public class ReadSettingFileException: Exception
    {
        #region プロパティ

        /// <summary>
        ///     メッセージIDを取得します。
        /// </summary>
        public MessageID MessageID { get; }

        #endregion
        #region コンストラクタ

        /// <summary>
        ///     指定された引数でオブジェクトを初期化する。
        /// </summary>
        public ReadSettingFileException(MessageID id)
        {
            // Only the message ID is kept. No message text is passed to the base Exception.
            this.MessageID = id;
        }

        #endregion
    }
}
