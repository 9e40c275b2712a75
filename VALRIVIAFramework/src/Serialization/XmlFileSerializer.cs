using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace VALRIVIA.Framework.Serialization
{
	/// <summary>
	/// オブジェクトを XML ファイルまたはストリームとの間でシリアル化します。
	/// </summary>
	/// <typeparam name="T">シリアル化する型</typeparam>
	public class XmlFileSerializer<T>
	{
		private readonly XmlSerializer _serializer = new XmlSerializer(typeof(T));

		/// <summary>
		/// XML ファイルを読み込んでオブジェクトを作成します。
		/// </summary>
		/// <param name="path">ファイルのパス</param>
		/// <returns>作成したオブジェクト</returns>
		public T Deserialize(string path)
		{
			using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				return this.Deserialize(stream);
			}
		}

		/// <summary>
		/// ストリームの現在位置から XML を読み込んでオブジェクトを作成します。
		/// </summary>
		/// <param name="stream">読み込むストリーム（閉じられません）</param>
		/// <returns>作成したオブジェクト</returns>
		public T Deserialize(Stream stream)
		{
			return (T)_serializer.Deserialize(stream);
		}

		/// <summary>
		/// オブジェクトを XML ファイルに書き込みます。既存のファイルは上書きされます。
		/// </summary>
		/// <param name="path">ファイルのパス</param>
		/// <param name="value">書き込むオブジェクト</param>
		public void Serialize(string path, T value)
		{
			using (var stream = new FileStream(path, FileMode.Create, FileAccess.Write, FileShare.None))
			{
				this.Serialize(stream, value);
			}
		}

		/// <summary>
		/// オブジェクトを XML（UTF-8、インデント付き）でストリームに書き込みます。
		/// </summary>
		/// <param name="stream">書き込むストリーム（閉じられません）</param>
		/// <param name="value">書き込むオブジェクト</param>
		public void Serialize(Stream stream, T value)
		{
			var settings = new XmlWriterSettings
			{
				Encoding = new UTF8Encoding(false),
				Indent = true,
				CloseOutput = false
			};
			using (XmlWriter writer = XmlWriter.Create(stream, settings))
			{
				_serializer.Serialize(writer, value);
			}
		}
	}
}
