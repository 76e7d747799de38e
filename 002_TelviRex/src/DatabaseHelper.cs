using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;

namespace TelviRex
{
    /// <summary>
    /// Keeps the recorder's database copy of a camera's presets (table TelviRexPresets: HostName,
    /// Channel, PresetName) in step with the names the camera reports.
    /// </summary>
    public sealed class DatabaseHelper
    {
        private static readonly DatabaseHelper _instance = new DatabaseHelper();

        private DatabaseHelper()
        {
        }

        public static DatabaseHelper Instance
        {
            get { return _instance; }
        }

        /// <summary>
        /// Removes the stored presets of the host and channel that the camera no longer has and adds
        /// the new ones. Without a reachable database nothing is stored; the failure is traced.
        /// </summary>
        public void SynPresets(string hostName, int channel, string[] names)
        {
            try
            {
                LocalDBConnection.RunOnce(db =>
                {
                    var stored = new List<string>();
                    using (var select = Command(db, "SELECT PresetName FROM TelviRexPresets WHERE HostName = @host AND Channel = @channel", hostName, channel, null))
                    using (var reader = select.ExecuteReader())
                    {
                        while (reader.Read())
                            stored.Add(reader.GetString(0));
                    }
                    foreach (var name in stored.Except(names))
                        using (var delete = Command(db, "DELETE FROM TelviRexPresets WHERE HostName = @host AND Channel = @channel AND PresetName = @name", hostName, channel, name))
                            delete.ExecuteNonQuery();
                    foreach (var name in names.Except(stored))
                        using (var insert = Command(db, "INSERT INTO TelviRexPresets (HostName, Channel, PresetName) VALUES (@host, @channel, @name)", hostName, channel, name))
                            insert.ExecuteNonQuery();
                });
            }
            catch (Exception e)
            {
                Trace.WriteLine("SynPresets: " + e.Message);
            }
        }

        private static SqlCommand Command(LocalDBConnection db, string sql, string hostName, int channel, string name)
        {
            var command = new SqlCommand(sql, db.Connection);
            command.Parameters.AddWithValue("@host", hostName);
            command.Parameters.AddWithValue("@channel", channel);
            if (name != null)
                command.Parameters.AddWithValue("@name", name);
            return command;
        }
    }
}
