/*
 * Opens SQL Server connections to a fixed catalog, and runs text queries that come back as DataSet
 * or DataTable results. The constructor only builds a connection string. The server comes from the
 * given address, or else from an ODBC registry entry, or else localhost. The SqlConnection itself
 * is created the first time Open is called. The query helpers open the connection themselves when
 * it is closed and close it again afterwards. Dispose releases the connection and clears the
 * field, so a later Open starts again with a new SqlConnection.
 */
using System;
using Microsoft.Win32;
using System.Data.SqlClient;
using System.Data;
using System.Diagnostics;

namespace TelviRex
{
  public class LocalDBConnection : IDisposable
  {
    #region Variables

    /// <summary>
    /// Shared by every method and guarded by lock(this) in Initialize, TryInitialize, Connected and
    /// Dispose; null until the first Open and again after Dispose.
    /// </summary>
    SqlConnection _db = null;
    String _connection;
    String _userName;

    #endregion

    #region Constructors

    public LocalDBConnection()
      : this(null, null, null)
    {    }

    public LocalDBConnection(String username, String password)
      : this(null, username, password)
    { }

    public LocalDBConnection(String ipAddress)
      : this(ipAddress, null, null)
    {     }

    /// <summary>
    /// Resolves and stores the connection string at once; nothing touches the network until Open.
    /// </summary>
    public LocalDBConnection(String ipAddress, String username, String password)
    {
      _userName = username;
      _connection = this.BuildConnectionString(ipAddress, username, password);
    }

    /// <summary>
    /// The server is looked up in this order: the explicit argument, the "Server" value under the
    /// machine-wide ODBC key, the same value under the per-user key, and finally "localhost". An
    /// empty string counts as missing at every step. Registry errors are swallowed, so lookup
    /// simply falls through to the next source.
    /// </summary>
    private String BuildConnectionString(String ipaddress, String username, String password)
    {
      SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder();
      string server = ipaddress;

      //We need to find where the ip is
      if (String.IsNullOrEmpty(server))
      {
        //1. Try local system first
        try
        {
          RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\ODBC\ODBC.INI\DigitalSentry");
          if (key != null)
          {
            object value = key.GetValue("Server", null);
            if (value != null)
              server = value.ToString();
            key.Close();
          }
        }
        catch
        { }
      }

      if (String.IsNullOrEmpty(server))
      {
        //2. Try current user
        try
        {
          RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\ODBC\ODBC.INI\DigitalSentry");
          if (key != null)
          {
            object value = key.GetValue("Server", null);
            if (value != null)
              server = value.ToString();
            key.Close();
          }
        }
        catch
        { }
      }

      if (String.IsNullOrEmpty(server))
        server = "localhost";


      builder.DataSource = server;

      // With no user name the Windows identity of the process is used (integrated security);
      // otherwise a SQL login is used and the password may be null.
      if (String.IsNullOrEmpty(username))
        builder.IntegratedSecurity = true;
      else
      {
        builder.IntegratedSecurity = false;
        builder.UserID = username;
        builder.Password = password;
      }
      builder.InitialCatalog = "DigitalSentry";
      // With this set to false, SqlConnection drops the password from its ConnectionString once
      // the connection is open.
      builder.PersistSecurityInfo = false;

      return builder.ConnectionString;
    }

    #endregion

    #region Properties

    public Boolean Connected
    {
      get
      {
        // Reports true only when a connection object exists and its State is Open; a closed or
        // broken connection reads as false.
        lock (this)
        {
          if (_db != null)
            return _db.State == ConnectionState.Open;
        }
        return false;
      }
    }

    #endregion

    #region Private methods

    private void Initialize()
    {
      lock (this)
      {
        if (_db == null)
          _db = new SqlConnection(_connection);
      }
    }

    /// <summary>
    /// Does the same as Initialize but does not let an exception escape. It traces the failure and
    /// returns false.
    /// </summary>
    private Boolean TryInitialize()
    {
      lock (this)
      {
          try
          {
              if (_db == null)
                  _db = new SqlConnection(_connection);
          }
          catch (Exception e)
          {
              Trace.WriteLine("Failed to initialize LocalDBConnection!");
              // Re-parses the stored string so that the password can be replaced with asterisks
              // before it is written to the trace.
              SqlConnectionStringBuilder logged = new SqlConnectionStringBuilder(_connection);
              if (!String.IsNullOrEmpty(logged.Password))
                  logged.Password = "*****";
              Trace.WriteLine("  Connection String: " + logged.ConnectionString);
              Trace.WriteLine("  Error: " + e.Message);
              if (_db != null)
              {
                  _db.Dispose();
                  _db = null;
              }

              return false;
          }
      }

      return true;
    }

    #endregion

    #region Public properties

    public SqlConnection Connection
    {
      get { return _db; }
    }

    #endregion

    #region Public methods

    /// <summary>
    /// Forces a connection to the database
    /// </summary>
    /// <returns>Returns if the connection was established or not.</returns>
    public Boolean Open()
    {
      // Creates the connection on demand. Exceptions from SqlConnection.Open are not caught here
      // and reach the caller.
      if (_db == null) { Initialize(); }
      if (_db != null)
      {
        _db.Open();
        if (this.Connected) { return true; }
      }
      return false;
    }

    /// <summary>
    /// Closes an already existing connection. No return value.
    /// </summary>
    public void Close()
    {
      if (_db != null)
      {
        _db.Close();
      }
    }

    public DataSet GetDataSet(String cmd)
    {
      DataSet objDS = new DataSet();
      // Records whether this call opened the connection, so that a connection the caller already
      // had open is left open.
      Boolean closeConnection = false;

      try
      {
        if (!this.Connected)
        {
          this.Open();
          closeConnection = true;
        }

        if (this.Connected)
        {
          using (SqlCommand command = new SqlCommand(cmd, _db))
          {
            command.CommandType = CommandType.Text;
            using (SqlDataAdapter adapter = new SqlDataAdapter(command))
            {
              adapter.Fill(objDS);
            }
          }

          if (closeConnection)
          {
            this.Close();
          }
        }
      }
      catch (Exception e)
      {
        Trace.WriteLine("Exception in GetDataSet: " + e.Message);
      }
      return objDS;
    }

    /// <summary>
    /// Works like GetDataSet but fills a single DataTable; on any failure it returns an empty
    /// table.
    /// </summary>
    public DataTable GetDataTable(String cmd)
    {
      DataTable objDT = new DataTable();
      Boolean closeConnection = false;

      try
      {
        if (!this.Connected)
        {
          this.Open();
          closeConnection = true;
        }

        if (this.Connected)
        {
          using (SqlCommand command = new SqlCommand(cmd, _db))
          {
            command.CommandType = CommandType.Text;
            using (SqlDataAdapter adapter = new SqlDataAdapter(command))
            {
              adapter.Fill(objDT);
            }
          }

          if (closeConnection)
          {
            this.Close();
          }
        }
      }
      catch (Exception e)
      {
        Trace.WriteLine("Exception in GetDataTable: " + e.Message);
      }
      return objDT;
    }

    /// <summary>
    /// Uses the parameterless constructor, which means the registry or localhost server and
    /// integrated security. The result of run is returned, or default(T) when Open returns false.
    /// An exception from Open or run still propagates, but the using block disposes the connection
    /// first.
    /// </summary>
    public static T RunOnce<T>(Func<LocalDBConnection, T> run)
    {
      using (LocalDBConnection db = new LocalDBConnection())
      {
        if (db.Open())
          return run(db);
      }

      return default(T);
    }

    public static void RunOnce(Action<LocalDBConnection> run)
    {
      using (LocalDBConnection db = new LocalDBConnection())
      {
        if (db.Open())
          run(db);
      }
    }

    #endregion

    #region IDisposable Members

    /// <summary>
    /// Closes before disposing and then nulls the field, so Connected reads false and a later Open
    /// builds a new connection.
    /// </summary>
    public void Dispose()
    {
      lock (this)
      {
        if (_db != null)
        {
          _db.Close();
          _db.Dispose();
          _db = null;
        }
      }
    }

    #endregion
  }
}
