/*
 * Describes one entry of a file list, found either by searching a folder with a file-name pattern
 * or from a given FileInfo. FileName, Size and Updated come from the file when one was found, and
 * FileName falls back to the pattern itself. Exists and ValidateFile combine three things into the
 * three-way FileListExistType. These are whether a file was found, whether a pattern was given
 * and, for the new settings format, the converter's check.
 */
using System.IO;
using System.Linq;
using Midarel.SFC.Extensions;
using Midarel.SFC.Manager;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// ファイル一覧のViewModel。
    /// </summary>
    public class UploadFileListViewModel
    {
        /// <summary>
        /// ファイル名。
        /// </summary>
        public string FileName => Info != null ? Path.GetFileNameWithoutExtension(Info.FullName) : Path.GetFileNameWithoutExtension(OrderName);
        /// <summary>
        /// サイズ。
        /// </summary>
        public string Size => Info?.Length.ToString();
        /// <summary>
        /// 更新。
        /// </summary>
        public string Updated => Info?.LastWriteTime.ToString();
        /// <summary>
        /// ファイルn定義名称。
        /// </summary>
        public string BuildingName { get; private set; }
        /// <summary>
        /// 現在国内モデルかを検証して、問題なし(T)/問題あり(F)を返す。
        /// </summary>
        public FileListExistType ValidatedOutput { get; private set; }

        /// <summary>
        /// ソフトでデータのファイル。
        /// true/false。
        /// </summary>
        public bool ValidateFile
        {
            get
            {
                // Old-format entries pass unless Exists is No, so NotCover also passes. New-format
                // entries pass unless ValidatedOutput is No, which is also its value when no file
                // was found, since No is the enum's zero value.
                if (IsNewSettingFile == false)
                {
                    return Exists != FileListExistType.No;
                }
                else
                {
                    return ValidatedOutput != FileListExistType.No;
                }
            }
        }
        /// <summary>
        /// 有無。
        /// </summary>
        public FileListExistType Exists
        {
            get
            {
                // With a pattern, or with no file at all, the result is Yes or No depending on
                // whether a file was found. Only an entry that has a file but no pattern gets
                // NotCover.
                if (!string.IsNullOrEmpty(OrderName) || Info == null)
                {
                    return Info != null ? FileListExistType.Yes : FileListExistType.No;
                }
                else
                {
                    return FileListExistType.NotCover;
                }
            }
        }
        /// <summary>
        /// フォルダから取ったファイル名。
        /// </summary>
        protected string OrderName { get; private set; }
        /// <summary>
        /// モデル。
        /// </summary>
        protected FileInfo Info { get; private set; }
        /// <summary>
        /// 新設定ファイルか。false:旧、true:新
        /// </summary>
        protected bool IsNewSettingFile { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="orderName">ファイル名の正規表現</param>
        /// <param name="targetDirectory">ファイルフォルダパス</param>
        public UploadFileListViewModel(string orderName,string targetDirectory, bool isNewSettingFileFormat = false)
        {
            OrderName = orderName;
            if (Directory.Exists(targetDirectory))
            {
                // OrderName is used as the search pattern, and the first match is taken. When the
                // folder is missing or nothing matches, Info stays null.
                var file = Directory.GetFiles(targetDirectory, OrderName).FirstOrDefault();
                if (file.IsNotEmpty())
                {
                    Info = new FileInfo(Path.Combine(targetDirectory, file));
                }
            }

            IsNewSettingFile = isNewSettingFileFormat;
            if (isNewSettingFileFormat)
            {
                // The converter is consulted only when a file was found. Otherwise BuildingName
                // stays null and ValidatedOutput keeps its default No.
                if (Info != null)
                {
                    var manager = new SettingConvertManager();
                    BuildingName = manager.GetBuildingName(Info.FullName);
                    ValidatedOutput = manager.GetValidatedOutput(Info.FullName) ? FileListExistType.Yes : FileListExistType.No;
                }
            }
        }
        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="info">ファイルモデル</param>
        public UploadFileListViewModel(FileInfo info)
        {
            // Sets neither a pattern nor the new-format flag, so Exists reports NotCover for a
            // non-null info and ValidateFile follows Exists.
            Info = info;
        }

        /// <summary>
        /// ファイル有無の結果。
        /// </summary>
        public enum FileListExistType
        {
            NotCover = -1,
            No,
            Yes,
        }
    }
}
