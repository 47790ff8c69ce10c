/*
 * Checks that InfoMessageEventArgs removes the bracketed ODBC driver prefix from a message, leaves
 * an unprefixed message unchanged and turns null into an empty string.
 */
using VdiDotNet;
using Xunit;

public class InfoMessageEventArgsTests
{
    [Theory]
    [InlineData("[Microsoft][ODBC SQL Server Driver][SQL Server]BACKUP DATABASE successfully processed.", "BACKUP DATABASE successfully processed.")]
    [InlineData("Processed 10 pages.", "Processed 10 pages.")]
    [InlineData(null, "")]
    public void StripsTheOdbcPrefixAndMakesNullEmpty(string message, string expected)
    {
        Assert.Equal(expected, new InfoMessageEventArgs(message).Message);
    }
}
