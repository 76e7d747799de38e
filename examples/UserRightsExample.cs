using System;
using dalteVia;

namespace Examples
{
    // 010: the rights of one user on two systems, summed up into the rights the client grants.
    internal static class UserRightsExample
    {
        public static int Run(string[] args)
        {
            var rights = new dsUserRights();
            rights.Add(1, "operator", "secret", "127.0.0.1");
            rights.Add(2, "operator", "secret", "127.0.0.2");
            rights.get_Item("1").RoleString = "Live Video;Print User";
            rights.get_Item("2").RoleString = "Recorded Video Viewer;Export User";

            Console.WriteLine("system 1: " + rights.get_Item("1").RoleString);
            Console.WriteLine("system 2: " + rights.get_Item("2").RoleString);
            Console.WriteLine("summary:  " + rights.UserRightsSummary().RoleString);
            return 0;
        }
    }
}
