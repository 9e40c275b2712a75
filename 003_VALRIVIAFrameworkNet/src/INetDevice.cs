namespace VALRIVIA.Framework.Net
{
	/// <summary>
	/// A device on the network that scripts run against: a display name and the host name or IP
	/// address to connect to.
	/// </summary>
	public interface INetDevice
	{
		/// <summary>
		/// Gets or sets the display name of the device.
		/// </summary>
		string Name { get; set; }

		/// <summary>
		/// Gets or sets the host name or IP address of the device.
		/// </summary>
		string Address { get; set; }
	}
}
