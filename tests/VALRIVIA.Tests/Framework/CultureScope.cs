using System;
using System.Globalization;
using System.Threading;

namespace VALRIVIA.Tests.Framework
{
	/// <summary>
	/// Sets the current culture of the thread for the lifetime of the scope.
	/// </summary>
	internal sealed class CultureScope : IDisposable
	{
		private readonly CultureInfo _culture = Thread.CurrentThread.CurrentCulture;

		public CultureScope(string name)
		{
			Thread.CurrentThread.CurrentCulture = new CultureInfo(name);
		}

		public void Dispose()
		{
			Thread.CurrentThread.CurrentCulture = _culture;
		}
	}
}
