using System;
using Xunit;

namespace Libraries.Tests
{
    public class SqlFunctionsTests
    {
        [Fact]
        public void SqlFunctionsWorkOutsideSqlServer()
        {
            Guid guid;
            Assert.True(Guid.TryParse(bradavel.sql._Generic.GetGUID(), out guid));
            Assert.NotEqual(bradavel.sql._Generic.GetGUID(), bradavel.sql._Generic.GetGUID());

            string session = bradavel.sql._Generic.GetUniqueSessionID();
            Assert.Matches("^" + DateTime.Now.ToString("yyyyMMdd") + "[0-9]{9}[0-9A-F]{8}$", session);
            Assert.NotEqual(session, bradavel.sql._Generic.GetUniqueSessionID());
            Assert.Equal("20240131130509120", bradavel.foundation._Generic.GetUniqueSessionID(new DateTime(2024, 1, 31, 13, 5, 9, 120)).Substring(0, 17));

            bradavel.sql._Generic.SendPipe("no server context: dropped");
        }
    }
}
