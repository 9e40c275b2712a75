/*
 * Reads and writes objects of type T as XML files. ReadObject returns default(T) instead of
 * throwing when the file is missing, fails to deserialize or holds another type. WriteObject
 * serializes to memory first. It then writes a temporary file and swaps it into place under one
 * lock shared by every T.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace Midarel.SFC.Utilities {
    using File = System.IO.File;

    public class GenericXmlSerializer<T> {
        /// <summary>
        /// XMLファイルからオブジェクトのデシリアライズを行います。
        /// </summary>
        /// <param name="path">XMLファイル</param>
        public T ReadObject(string path) {
            XmlSerializer serializer = new XmlSerializer(typeof(T));
            object obj = null;

            if (File.Exists(path)) {
                using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read)) {
                    try {
                        obj = serializer.Deserialize(stream);
                    } catch (Exception) {
                    }
                }
            }

            // The is test also turns a null result into default(T).
            return (obj is T) ? (T)obj : default(T);
        }

        /// <summary>
        /// オブジェクトのXMLファイルへのシリアライズを行います。
        /// </summary>
        /// <param name="path">XMLファイル</param>
        /// <param name="graph">クラスオブジェクト</param>
        public void WriteObject(string path, T graph) {
            XmlSerializer serializer = new XmlSerializer(typeof(T));

            using (MemoryStream stream = new MemoryStream()) {
                // Serializing into memory first means a serialization error throws before any file
                // is touched.
                serializer.Serialize(stream, graph);
                stream.Seek(0, SeekOrigin.Begin);

                // SyncObject lives in the non-generic companion class, so a single lock covers
                // writes for every T in the process rather than one lock per T.
                lock (GenericXmlSerializer.SyncObject) {
                    // ファイルの壊れ防止
                    // 同ファイルを別タスクが書込中に書込が発生しないように制御
                    // IO排他制御
                    string tempPath = path + ".tmp";
                    File.WriteAllBytes(tempPath, stream.ToArray());

                    // ファイル存在時原子置換
                    if (File.Exists(path)) {
                        // Passing null keeps no backup copy of the replaced file.
                        File.Replace(tempPath, path, null);
                        return;
                    }

                    // ファイル未存在時ファイル移動
                    File.Move(tempPath, path);
                }
            }
        }
    }

    public static class GenericXmlSerializer {
        public static readonly object SyncObject = new object();
    }
}
