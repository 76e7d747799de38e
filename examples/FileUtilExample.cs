using System;
using ZalnoLin;

namespace Examples
{
    // 003: save, append to, read and kill the file named, describe it, and save a small recordset
    // beside it as CSV.
    internal static class FileUtilExample
    {
        public static int Run(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: files <file>");
                return 2;
            }
            string file = args[0];
            string text = "first line";
            var util = new cFileUtil();
            Console.WriteLine("save: " + util.SaveTextToFile(ref file, ref text));
            Console.WriteLine("append: " + util.AppendToTextFile(file, "second line"));
            Console.WriteLine("read: " + util.GetFile(ref file).TrimEnd());

            var info = new dsFileInfo();
            info.FullFileName = file;
            Console.WriteLine("file info: {0} in {1}, exists {2}, version: {3}", info.FileName, info.FilePath, info.FileExists(), info.FileVersion());

            var systems = new ADODB.Recordset();
            systems.Fields.Append("Name", ADODB.DataTypeEnum.adVarChar, 20);
            systems.Fields.Append("Port", ADODB.DataTypeEnum.adInteger);
            systems.Open();
            foreach (var name in new[] { "Lobby", "Yard" })
            {
                systems.AddNew();
                systems.Fields["Name"].Value = name;
                systems.Fields["Port"].Value = 18772;
                systems.Update();
            }
            systems.MoveFirst();
            string csv = file + ".csv";
            Console.WriteLine("csv: " + util.SaveRSToCSV(systems, csv));
            Console.WriteLine(util.GetFile(ref csv).TrimEnd().Replace("\r", Environment.NewLine));

            Console.WriteLine("kill: " + util.KillFile(ref file) + ", exists " + util.FileExists(file));
            util.KillFile(ref csv);
            return 0;
        }
    }
}
