using System;
using System.Drawing;
using System.Windows.Forms;
using Zenvito.Client.UI;
using Zenvito.Client.UI.Windows;

namespace Examples
{
    // 007: a WinForms task dialog with two command links. It is shown and waits for an answer; an
    // id given as argument (Disk, Mail or Cancel) is pressed as soon as the dialog is shown.
    internal static class TaskDialogExample
    {
        public static int Run(string[] args)
        {
            var dialog = new WinTaskDialogBase
            {
                WindowTitle = "Export",
                MainInstruction = "How do you want to export the recording?",
                Content = "The recording from 10:00 to 10:15 holds 3 cameras.",
                AllowCancel = true,
                Buttons = new CommandButton[]
                {
                    new CommandLink("Disk", "Save to disk", "Writes an MP4 file to a folder.", false),
                    new CommandLink("Mail", "Send by e-mail", "Attaches a short clip to a message.", false),
                },
            };
            string answer = null;
            var engine = new WinTaskDialogLayoutEngine();
            using (var form = new Form())
            {
                int width = engine.CalculateWidth(dialog);
                engine.BuildTaskDialog(dialog, form, new Rectangle(0, 0, width, engine.CalculateHeight(dialog, width)));
                WinTaskDialogLayoutEngine.HookButtonClickHandler(form, (sender, e) =>
                {
                    WinTaskDialogLayoutEngine.TryGetCommandId((Control)sender, out answer);
                    form.Close();
                });
                if (args.Length > 0)
                    form.Shown += (sender, e) => WinTaskDialogLayoutEngine.PerformButtonClick(form, args[0]);
                Application.Run(form);
            }
            Console.WriteLine("answer: " + (answer ?? "none"));
            return 0;
        }
    }
}
