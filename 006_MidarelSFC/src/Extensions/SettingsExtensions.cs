using System.Linq;
using Midarel.Entity;
namespace Midarel.SFC.Extensions {
	public static class SettingsExtensions {
		public static bool ValidEngineerFile(this Settings source) {
			// Only BACnet systems qualify; Japan needs the built-in BACnet server, every other
			// country an external gateway (008 names: BACnet, ServerTypes.BACnet, Gateway).
			if (source == null || source.SystemType != SystemTypes.BACnet) {
				return false;
			}
			if (source.CountryType == CountryTypes.Japan) {
				return source.ServerType == ServerTypes.BACnet;
			}
			return source.ServerType == ServerTypes.Gateway;
		}
		public static bool HasIoFunction(this Settings source, IOFunctions ioFunction) {
			// Looks at every server DIO channel and every control link.
			return source.ServerSettings.Any(s => s.DigitalIOInterface.Any(io => io.Channels.Any(ch => ch.IOFunction == ioFunction))) || source.ControlCommunicationSetting.Links.Any(link => link.IOFunction == ioFunction);
		}
	}
}
