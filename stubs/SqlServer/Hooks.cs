// Stand-in for Microsoft SQL Server: the two places where it hosts outside code, its virtual
// device interface (stubs/Vdi) and the SQL CLR function dbo.IMPLEMENTVDI (001_CLRVDIPRIVOVIO).
using System.Data.SqlTypes;
using System.IO;

namespace SqlStandIn
{
    static class Hooks
    {
        /// <summary>The server's end of the virtual device a client created under this name.</summary>
        public static Stream OpenDevice(string name) => Vdi.ServerDevice.Open(name);

        /// <summary>Runs the CLR function with its 13 arguments as SqlString; its SqlInt32 result (NULL as null).</summary>
        public static object ImplementVdi(string[] a)
        {
            var r = CLR_VDI_PRIVOVIO.UserDefinedFunctions.IMPLEMENTVDI(a[0], a[1], a[2], a[3], a[4], a[5], a[6], a[7], a[8], a[9], a[10], a[11], a[12]);
            return r.IsNull ? (object)null : r.Value;
        }
    }
}
