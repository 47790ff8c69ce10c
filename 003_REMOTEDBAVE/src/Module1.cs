/*
 * Runs one SQL Server backup or restore, chosen by command-line arguments, with the data passing
 * over a TCP connection to a remote host through a VdiEngine. Main reads the arguments and
 * decrypts the password with Decrypt_String when SQL authentication is used. It then builds the
 * T-SQL script, connects a TcpClient and passes the script and the network stream to
 * VdiEngine.ExecuteCommand. For restores, DatabaseExist chooses between a script that overwrites
 * an existing database and one that creates it first. The outcome is reported through the process
 * exit code and the Windows event log.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using VdiDotNet;

namespace REMOTEDBAVE
{
    internal static class Module1
    {
        /// <summary>
        /// Set after the first Decrypt_String call, so the random fill of sKey runs at most once
        /// per process.
        /// </summary>
        private static bool sKeyruns;
        /// <summary>
        /// Shared between calls; Decrypt_String assigns it a fixed value right before hashing, so
        /// the key bytes come from that assignment.
        /// </summary>
        private static string sKey;

        /// <summary>
        /// Only a terminating exception changes the exit code, which is derived from the exception
        /// object's hash code, as Main's general catch does.
        /// </summary>
        public static void UnhandledExceptionEventRaised(object sender, UnhandledExceptionEventArgs e)
        {
            if (e.IsTerminating)
            {
                Environment.ExitCode = e.ExceptionObject.GetHashCode();
            }
        }

        private static bool IsValidIP(string addr)
        {
            //create our Regular Expression object
            var re = new Regex("^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$");
            // check to make sure an ip address was provided
            var result = default(bool);
            if (addr == "")
            // no address provided so return false
            {
                result = false;
            }
            else
            {
                // address provided so use the IsMatch Method
                // of the Regular Expression object
                result = re.IsMatch(addr);
            }
            return result;
        }

        /// <summary>
        /// Expects Base64 text whose first 16 bytes are the IV, followed by ciphertext. The key is
        /// the 16-byte MD5 hash of sKey, used with RijndaelManaged's default CBC mode and PKCS7
        /// padding.
        /// </summary>
        private static string Decrypt_String(string Str)
        {
            var retVal = default(string);
            var Provider = default(MD5CryptoServiceProvider);
            var Algorithm = new RijndaelManaged();
            string StrPassword;
            int iBlockSize = 16;  // AES = 16
            Provider = new MD5CryptoServiceProvider();
            StrPassword = "";
            byte[] Iv;
            try
            {
                /*Dummy Data for good randomize*/
                if (!sKeyruns)
                {
                    VBMath.Randomize(76456d);
                    int rndCount = 0;
                    do
                    {
                        sKey += Strings.Chr(Convert.ToInt32(Math.Round(255d * VBMath.Rnd())));
                        rndCount += 1;
                    }
                    while (!(rndCount > 1000));
                    sKeyruns = true;
                }
                // Key
                sKey = "<DECRYPTION_KEY>";
                var Key = Provider.ComputeHash(UTF8Encoding.UTF8.GetBytes(sKey));
                Provider.Clear();
                // Decryption
                var Data = Convert.FromBase64String(Str);
                var CipherData = default(CryptoStream);
                var Crypto = new MemoryStream(Data);
                var StrDecrypt = new byte[16];
                // Taking the IV off the front leaves the MemoryStream positioned at the
                // ciphertext, which the CryptoStream then reads.
                Crypto.Read(StrDecrypt, 0, iBlockSize);
                Iv = StrDecrypt;

                // Initialisierung des Rijndael-Objektes
                Algorithm.IV = Iv;
                Algorithm.Key = Key;
                CipherData = new CryptoStream(Crypto, Algorithm.CreateDecryptor(), CryptoStreamMode.Read);
                // The buffer is total length minus the IV plus one; e.g. 48 decoded bytes give 33
                // bytes for 32 cipher bytes. Padding removal shortens the plaintext, so ReadLen
                // rather than Data.Length bounds the string.
                Data = new byte[(int)Crypto.Length - iBlockSize + 1];
                int ReadLen;
                ReadLen = CipherData.Read(Data, 0, Data.Length);
                StrPassword = UTF8Encoding.UTF8.GetString(Data, 0, ReadLen);
                CipherData.Close();
                Algorithm.Clear();
                retVal = StrPassword;
            }
            catch (Exception)
            {
                // StrPassword is still empty when decoding or decryption throws, so bad input
                // yields "".
                retVal = StrPassword;
            }

            return retVal;
        }

        [STAThread()]
        public static void Main()
        {
            AppDomain.CurrentDomain.UnhandledException += UnhandledExceptionEventRaised;
            VdiEngine cls;
            var retValue = 0;
            TcpClient conn = null;
            NetworkStream THEStream = null;

            // Programmstart
            var args = My.MyProject.Application.CommandLineArgs;
            var _con = "";
            var _addr = "";
            int _bandsize;
            long _timeout = 0;
            var _port = "";
            var _dbname = "";
            var _OS = "";
            var _RestorePath = "";
            var _OperationType = "";
            var _CertPath = "";
            var _restoreOption = "";
            var _backupOption = "";
            _bandsize = 524288; // Bandsize = 512 KBytes
            var cSql = "";
            var _Password = "";
            retValue = -1;
            // At least 12 arguments fill the settings: connection string, host, port, database,
            // VDI name, restore clause, operation type, then index 8 _CertPath, 9 recovery flag,
            // 10 encrypted password and 11 _timeout. With fewer arguments they all stay empty or
            // zero.
            var _ips = args.Count;
            if (_ips > 11)
            {
                // Connection Paramterers
                _con = args[0].Trim();
                _addr = args[1].Trim();
                _port = args[2].Trim();

                // Backup Paramterers  for Restore Command line
                _dbname = args[3].Trim();
                _OS = args[4].Trim();
                _RestorePath = args[5].TrimEnd();
                _OperationType = args[6].Trim();
                _CertPath = args[8].Trim();
                _restoreOption = args[9].Trim();
                _Password = args[10].Trim();
                _timeout = Conversions.ToLong(args[11].Trim());
            }
            try
            {
                var Builder = new SqlConnectionStringBuilder(_con);
                // Only SQL logins with a supplied password get the decrypted value written into
                // the connection string.
                if (!Builder.IntegratedSecurity & _Password != "")
                {
                    Builder.Password = Decrypt_String(_Password);
                }

                // Doubling ] lets the name sit inside [ ] in the generated T-SQL, e.g. a]b becomes
                // [a]]b].
                var dbNameSql = _dbname.Replace("]", "]]");

                // "0" selects backup; any other value, including an empty one, selects restore.
                if (_OperationType.Trim() == "0")
                {
                    // Backup Operation
                    if (_CertPath.ToLower().Trim() == "1")
                    {
                        _backupOption += Conversions.ToString(Interaction.IIf(_backupOption == "", " WITH FORMAT", ", FORMAT"));
                    }
                    else
                    {
                        _backupOption += Conversions.ToString(Interaction.IIf(_backupOption == "", " WITH DIFFERENTIAL", ", DIFFERENTIAL"));
                    }

                    // {0} is left unformatted here; the text goes unchanged to ExecuteCommand.
                    cSql = "BACKUP DATABASE [" + dbNameSql + "] TO VIRTUAL_DEVICE=N'{0}'" + _backupOption;
                    conn = new TcpClient();
                    // Backup sets a 512 KB send buffer before connecting and a 40-second receive
                    // timeout, while restore sets only the receive buffer.
                    conn.SendBufferSize = _bandsize;
                    conn.ReceiveTimeout = 40000;
                    if (IsValidIP(_addr))
                    {
                        conn.Connect(IPAddress.Parse(_addr), Conversions.ToInteger(_port));
                    }
                    else
                    {
                        conn.Connect(_addr, Conversions.ToInteger(_port));
                    }

                    THEStream = conn.GetStream();
                    cls = new VdiEngine();
                    cls.VDINAME = _OS;
                    cls.CON = new SqlConnection(Builder.ConnectionString);
                    cls.ExecuteCommand(cSql, THEStream);
                    retValue = 0; // Operation completed successfully
                    // Written only when ExecuteCommand returns without throwing.
                    EventLog.WriteEntry("REMOTEDBAVE", "Datenbank: \"" + _dbname + "\" wurde erfolgreich gesichert.", EventLogEntryType.Information);
                    // Restore Operation
                }
                else
                {
                    // The receive buffer is rounded to a multiple of 1024 from _timeout. For
                    // example 5000 gives round(4.88 + 1) = 6, i.e. 6144 bytes, and 0 gives 1024.
                    _bandsize = Convert.ToInt32(Math.Round(_timeout / (double)1024 + 1) * 1024);
                    if (_RestorePath != "")
                    {
                        // DatabaseExist opens and closes its own SqlConnection, separate from the
                        // one given to VdiEngine.
                        if (DatabaseExist(new SqlConnection(Builder.ConnectionString), _dbname)) // database already exists
                        {
                            // SINGLE_USER WITH ROLLBACK IMMEDIATE ends other sessions so RESTORE
                            // can replace the database, and MULTI_USER reopens it afterwards.
                            // _RestorePath is appended verbatim as the rest of the RESTORE clause.
                            cSql = "USE [MASTER]\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE\r\n" + "RESTORE DATABASE [" + dbNameSql + "] FROM VIRTUAL_DEVICE=N'{0}' " + _RestorePath + "\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET MULTI_USER";
                        }
                        else
                        {
                            // A missing database is created first, and its owner is set to SA both
                            // before and after the restore.
                            cSql = "USE [MASTER]\r\n" + "CREATE DATABASE [" + dbNameSql + "]\r\n" + "ALTER AUTHORIZATION ON DATABASE::[" + dbNameSql + "] TO [SA]" + "\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE\r\n" + "RESTORE DATABASE [" + dbNameSql + "] FROM VIRTUAL_DEVICE=N'{0}' " + _RestorePath + "\r\n" + "ALTER AUTHORIZATION ON DATABASE::[" + dbNameSql + "] TO [SA]" + "\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET MULTI_USER";
                        }
                    }
                    else
                    {
                        // Without a restore clause, _restoreOption "1" gives WITH RECOVERY; any
                        // other value restores WITH NORECOVERY, leaving the database able to take
                        // further restores.
                        cSql = "USE [MASTER]\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE\r\n" + "RESTORE DATABASE [" + dbNameSql + "] FROM VIRTUAL_DEVICE=N'{0}' WITH " + Conversions.ToString(Interaction.IIf(_restoreOption == "1", "RECOVERY", "NORECOVERY")) + "\r\n" + "ALTER DATABASE [" + dbNameSql + "] SET MULTI_USER";
                    }

                    conn = new TcpClient();
                    if (IsValidIP(_addr))
                    {
                        conn.Connect(IPAddress.Parse(_addr), Conversions.ToInteger(_port));
                    }
                    else
                    {
                        conn.Connect(_addr, Conversions.ToInteger(_port));
                    }

                    // The buffer is set after connecting, using the size derived from _timeout
                    // above.
                    conn.ReceiveBufferSize = _bandsize;
                    cls = new VdiEngine();
                    cls.VDINAME = _OS;
                    cls.CON = new SqlConnection(Builder.ConnectionString);
                    var RestoreStream = conn.GetStream();
                    try
                    {
                        cls.ExecuteCommand(cSql, RestoreStream);
                    }
                    finally
                    {
                        // The restore stream is disposed here; THEStream stays null on this path,
                        // so the outer finally only closes conn.
                        if (RestoreStream is object)
                            RestoreStream.Dispose();
                    }

                    retValue = 0; // Operation completed successfully
                                  // Programmende
                    EventLog.WriteEntry("REMOTEDBAVE", "Datenbank: \"" + _dbname + "\" wurde erfolgreich zurückgespielt.", EventLogEntryType.Information);
                }

                // Base Exceptions
            }
            catch (System.Security.SecurityException)
            {
                // Exit codes: 0 success, 10 security error, 100 SQL error.
                retValue = 10; // Domain Authenticate Error
            }
            catch (SqlException ex)
            {
                retValue = 100; // SQL Ausnahmen
                EventLog.WriteEntry("REMOTEDBAVE", ex.Message, EventLogEntryType.Error);
            }
            catch (Exception ex)
            {
                // Other failures exit with the exception's hash code, which differs between
                // exception instances; the message goes to the event log.
                retValue = ex.GetHashCode(); // Sonstige Ausnahmen
                EventLog.WriteEntry("REMOTEDBAVE", ex.Message, EventLogEntryType.Error);
            }
            finally
            {
                // Cleaning up Network interface
                try
                {
                    // Each cleanup step has its own try, so one failing step does not skip the
                    // rest.
                    if (THEStream != null)
                        THEStream.Close();
                }
                catch (Exception)
                {
                }

                try
                {
                    if (THEStream != null)
                        THEStream.Dispose();
                }
                catch (Exception)
                {
                }

                try
                {
                    if (conn != null)
                        conn.Close();
                }
                catch (Exception)
                {
                }

                // Set in finally, so every path, including the caught exceptions above, reports
                // retValue as the exit code.
                Environment.ExitCode = retValue;
            }
        }

        /// <summary>
        /// Datenbankexistenz überprüfen
        /// </summary>
        private static bool DatabaseExist(SqlConnection con, string DBNAme)
        {
            var Dr = default(DataTable);
            var retVal = false;
            try
            {
                // The connection is opened only if needed and is closed before returning on both
                // the success and failure paths.
                if (con.State != ConnectionState.Open)
                {
                    con.Open();
                }

                Dr = con.GetSchema("DataBases");
                foreach (DataRow row in Dr.Rows)
                {
                    // The names are compared trimmed and case-insensitively, so "Sales " matches
                    // "sales".
                    if ((DBNAme.ToLower().Trim() ?? "") == (row["database_name"].ToString().Trim().ToLower() ?? ""))
                    {
                        retVal = true;
                        break;
                    }
                }

                if (Dr is object)
                {
                    Dr = null;
                }

                con.Close();
                return retVal;
            }
            catch (Exception)
            {
                try
                {
                    con.Close();
                }
                catch (Exception)
                {
                }

                try
                {
                    if (con is object)
                    {
                        con = null;
                    }
                }
                catch (Exception)
                {
                }

                try
                {
                    if (Dr is object)
                    {
                        Dr = null;
                    }
                }
                catch (Exception)
                {
                }

                // Any failure, including a failed login, reports false, which sends Main to the
                // CREATE DATABASE script.
                return false;
            }
        }
    }
}
