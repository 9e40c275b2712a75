namespace Midarel.SFC.Checker
{
    /// <summary>
    /// Keys of the grid columns that the checkers point their errors at.
    /// </summary>
    internal static class ColumnAddress
    {
        public const string AddressKey = "Address";
        public const string DefaultGatewayKey = "DefaultGateway";
        public const string DisplayNameKey = "DisplayName";
        public const string DnsKey = "Dns";
        public const string IPAddressKey = "IPAddress";
        public const string ModelNameKey = "ModelName";
        public const string ProxyKey = "Proxy";
        public const string PulseConstantsKey = "PulseConstants";
        public const string SubnetMaskKey = "SubnetMask";
        public const string UnitNameKey = "UnitName";
    }
}
