using System.Linq;
using Midarel.Entity;
namespace Midarel.SFC.Extensions {
	public static class SettingsExtensions {
		public static bool ValidEngineerFile(this Settings source) {
			// Only Multi systems qualify; Japan needs an internal server, every other country an
			// external one.
			if (source == null || source.SystemType != SystemTypes.Multi) {
				return false;
			}
			if (source.CountryType == CountryTypes.Japan) {
				return source.ServerType == ServerTypes.Internal;
			}
			return source.ServerType == ServerTypes.External;
		}
		public static bool HasIoFunction(this Settings source, IOFunctions ioFunction) {
			// Looks at every server DIO channel and every control link.
			return source.ServerSettings.Any(s => s.DigitalIOInterface.Any(io => io.Channels.Any(ch => ch.IOFunction == ioFunction))) || source.ControlCommunicationSetting.Links.Any(link => link.IOFunction == ioFunction);
		}
	}
}
