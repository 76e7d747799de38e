using System;
using System.Linq;
using System.Threading;
using Dranetia.UniversalKeyboard.Kbd5000;
using HidSharp;

namespace Examples
{
    // 016: start the control keyboard's manager, print each event it raises for the seconds given,
    // then turn the keyboard's lights off.
    internal static class KeyboardExample
    {
        private const int VendorId = 4970;

        public static int Run(string[] args)
        {
            int seconds = args.Length > 0 ? int.Parse(args[0]) : 10;
            var manager = new Kbd5000Mgr();
            manager.KeyPush += (s, e) => Print("key push", e);
            manager.KeyRelease += (s, e) => Print("key release", e);
            manager.JoystickMove += (s, e) => Print("joystick move", e);
            manager.KeyboardInserted += (s, e) => Console.WriteLine("keyboard inserted");
            manager.KeyboardRemoved += (s, e) => Console.WriteLine("keyboard removed");
            if (!DeviceList.Local.GetHidDevices(VendorId).Any())
                Console.WriteLine("no keyboard unit is attached");
            Console.WriteLine("listening for {0} s", seconds);
            Thread.Sleep(TimeSpan.FromSeconds(seconds));
            manager.StopKeyboardLights();
            Console.WriteLine("lights off");
            return 0;
        }

        private static void Print(string what, EventArgs e)
        {
            var key = (KbdEventArgs)e;
            if (key.Axes != null)
                Console.WriteLine("{0}: unit {1}, axes {2}", what, key.ProductId, string.Join(" ", key.Axes));
            else
                Console.WriteLine("{0}: unit {1}, key at {2} = {3}", what, key.ProductId, key.KeyIndex, key.KeyValue);
        }
    }
}
