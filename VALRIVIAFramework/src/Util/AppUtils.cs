using System;
using System.Configuration;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// アプリケーションに関する情報を提供します。
	/// </summary>
	public static class AppUtils
	{
		/// <summary>
		/// アプリケーションのフォルダを取得します。
		/// </summary>
		/// <returns>アプリケーションのフォルダ（末尾の区切り文字なし）</returns>
		public static string GetAppPath()
		{
			// The base directory of the domain is the folder of the executable, also when a test
			// runner hosts the assemblies in a domain of its own.
			return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
		}

		/// <summary>
		/// アプリケーション構成ファイルの appSettings から値を取得します。
		/// </summary>
		/// <param name="key">キー</param>
		/// <returns>値。キーが無い場合は null。</returns>
		public static string GetAppSetting(string key)
		{
			return ConfigurationManager.AppSettings[key];
		}

		/// <summary>
		/// エントリアセンブリを取得します。
		/// </summary>
		/// <returns>エントリアセンブリ。エントリアセンブリが無い場合（テスト ランナーのドメインなど）は呼び出し元のアセンブリ。</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static Assembly GetEntryAssembly()
		{
			return Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
		}

		/// <summary>
		/// 呼び出し元のアセンブリを取得します。
		/// </summary>
		/// <returns>このメソッドを呼び出したコードを含むアセンブリ</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static Assembly GetExecutingAssembly()
		{
			return Assembly.GetCallingAssembly();
		}

		/// <summary>
		/// エントリアセンブリのタイトル属性を取得します。
		/// </summary>
		/// <returns>タイトル属性。属性が無い場合はアセンブリ名を持つ属性。</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static AssemblyTitleAttribute GetAssemblyTitleAttribute()
		{
			Assembly assembly = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
			var attribute = (AssemblyTitleAttribute)System.Attribute.GetCustomAttribute(assembly, typeof(AssemblyTitleAttribute));
			return attribute ?? new AssemblyTitleAttribute(assembly.GetName().Name);
		}

		/// <summary>
		/// エントリアセンブリの著作権属性を取得します。
		/// </summary>
		/// <returns>著作権属性。属性が無い場合は空の著作権を持つ属性。</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static AssemblyCopyrightAttribute GetAssemblyCopyrightAttribute()
		{
			Assembly assembly = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
			var attribute = (AssemblyCopyrightAttribute)System.Attribute.GetCustomAttribute(assembly, typeof(AssemblyCopyrightAttribute));
			return attribute ?? new AssemblyCopyrightAttribute(string.Empty);
		}

		/// <summary>
		/// 全ユーザー共通のアプリケーション データ フォルダを取得します。
		/// </summary>
		/// <returns>共通アプリケーション データ フォルダの下の、エントリアセンブリの製品名のフォルダ</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string GetAllUsersAppDataPath()
		{
			Assembly assembly = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
			var product = (AssemblyProductAttribute)System.Attribute.GetCustomAttribute(assembly, typeof(AssemblyProductAttribute));
			string name = product != null && StringUtils.HasText(product.Product) ? product.Product : assembly.GetName().Name;
			return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), name);
		}
	}
}
