/*
 * Lists the separator characters a CSV file can use.
 */
namespace Midarel.SFC
{
    /// <summary>
    /// CSVの区切り文字
    /// </summary>
    public enum EngineerFileSeparateCharType
    {
        Comma,

        Semicolon,

        Tab
    }
}
