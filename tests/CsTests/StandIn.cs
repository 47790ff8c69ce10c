using System;
using System.Data.SqlClient;
using System.IO;
using System.Security.Cryptography;
using System.Text;

// The SQL Server stand-in that tests/run.sh starts (SQLSTANDIN_PORT, SQLSTANDIN_USER, SQLSTANDIN_PASSWORD).
static class StandIn
{
    public static string Login
    {
        get { return "Server=127.0.0.1," + Environment.GetEnvironmentVariable("SQLSTANDIN_PORT") + ";User ID=" + Environment.GetEnvironmentVariable("SQLSTANDIN_USER"); }
    }

    public static string Password
    {
        get { return Environment.GetEnvironmentVariable("SQLSTANDIN_PASSWORD"); }
    }

    public static object Scalar(string sql)
    {
        using (var con = new SqlConnection(Login + ";Password=" + Password))
        {
            con.Open();
            return new SqlCommand(sql, con).ExecuteScalar();
        }
    }

    // A new database holding table T with the one value 1.
    public static string NewDatabase()
    {
        string db = "cs" + Guid.NewGuid().ToString("N");
        Scalar("CREATE DATABASE [" + db + "]");
        Scalar("CREATE TABLE [" + db + "].dbo.T (v int)");
        Scalar("INSERT INTO [" + db + "].dbo.T (v) VALUES (1)");
        return db;
    }

    // The form REMOTEDBAVE decrypts: AES with the MD5 of the key text, the IV in front, Base64.
    public static string Encrypt(string text)
    {
        using (var aes = Aes.Create())
        {
            aes.Key = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes("<DECRYPTION_KEY>"));
            var ms = new MemoryStream();
            ms.Write(aes.IV, 0, 16);
            using (var cs = new CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write))
            {
                byte[] b = Encoding.UTF8.GetBytes(text);
                cs.Write(b, 0, b.Length);
            }
            return Convert.ToBase64String(ms.ToArray());
        }
    }
}
