using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Zenvito.Client.UI;
using Zenvito.Client.UI.Windows;

namespace Suite.Tests
{
    public class ClientUITests
    {
        [Fact]
        public void CommandButtons_HaveCaptionsAndAStandardOrder()
        {
            Assert.Equal("OK", CommandButton.OK.Command);
            Assert.Equal("< Back", CommandButton.Back.Command);
            Assert.Equal("Next >", CommandButton.Next.Command);
            Assert.True(CommandButton.IsStandardCommandButton(CommandButton.Cancel));
            var copy = new CommandButton("cancel", "Stop", false);
            Assert.False(CommandButton.IsStandardCommandButton(copy));
            Assert.Equal(CommandButton.Cancel, copy);
            Assert.NotEqual(new CommandLink("Cancel", "Stop", false), (CommandButton)copy);

            var custom = new CommandButton("Apply", "Apply", true);
            var buttons = new[] { CommandButton.Close, custom, CommandButton.Cancel, CommandButton.Yes, CommandButton.OK };
            CommandButton.ApplyStandardSort(ref buttons);
            Assert.Equal(new[] { "OK", "Yes", "Cancel", "Close", "Apply" }, buttons.Select(b => b.Id));
        }

        private static WinTaskDialogBase Dialog()
        {
            return new WinTaskDialogBase
            {
                WindowTitle = "Export",
                MainInstruction = "Export the recording?",
                Content = "The recording is 2 GB.",
                ExpandedInformation = "It is kept on the recorder.",
                Verification = "Do not ask again",
                ProgressBar = true,
                Buttons = new CommandButton[]
                {
                    new CommandLink("Disk", "Export to disk", "Writes an MP4 file", false),
                    new CommandLink("Mail", "Send by e-mail", false),
                    CommandButton.Cancel,
                },
            };
        }

        [Fact]
        public void LayoutEngine_BuildsAnswersAndTearsDownADialog()
        {
            var engine = new WinTaskDialogLayoutEngine();
            var dialog = Dialog();
            // A page hosted as the WPF TaskDialog hosts it: a form that is not top-level.
            using (var window = new Form())
            using (var form = new Form { TopLevel = false })
            {
                int width = engine.CalculateWidth(dialog);
                int height = engine.CalculateHeight(dialog, width);
                engine.BuildTaskDialog(dialog, form, new Rectangle(0, 0, width, height));
                window.Controls.Add(form);
                window.Show();
                form.Show();
                Assert.Equal("Export", form.Text);

                var chevron = (ChevronButton)form.Controls.Find("BUTTON_CHEVRON", true).Single();
                var verification = form.Controls.Find("CHECK_VERIFICATION", true).Single();
                Assert.Equal(new Size(19, 19), chevron.Size);
                Assert.Equal(chevron.Size, verification.Size);
                var details = form.Controls.Find("LABEL_EXPANDED_INFORMATION", true).Single();
                Assert.Equal("Details", form.Controls.Find("LABEL_COLLAPSED_TEXT", true).Single().Text);
                Assert.False(details.Visible);
                int collapsed = form.Height;
                chevron.PerformClick();
                Assert.True(details.Visible);
                Assert.Equal(collapsed + details.Height, form.Height);
                Assert.Equal("Hide details", form.Controls.Find("LABEL_EXPANDED_TEXT", true).Single().Text);
                Assert.Equal("Export the recording?", form.Controls.Find("LABEL_MAIN_INSTRUCTION", true).Single().Text);
                Assert.Single(form.Controls.Find("PROGRESS_PROGRESS", true));
                Assert.Single(form.Controls.Find("CHECK_VERIFICATION", true));
                Assert.IsType<CommandLinkButton>(WinTaskDialogLayoutEngine.FindCommandButton(form, "Disk"));

                var pressed = new List<string>();
                WinTaskDialogLayoutEngine.HookButtonClickHandler(form, (sender, e) =>
                {
                    string id;
                    Assert.True(WinTaskDialogLayoutEngine.TryGetCommandId((Control)sender, out id));
                    pressed.Add(id);
                });
                WinTaskDialogLayoutEngine.PerformButtonClick(form, "Mail");
                WinTaskDialogLayoutEngine.PerformButtonClick(form, "Cancel");
                Assert.Equal(new[] { "Mail", "Cancel" }, pressed);
                Assert.Same(WinTaskDialogLayoutEngine.FindCommandButton(form, "Cancel"), form.AcceptButton);
                Assert.False(WinTaskDialogLayoutEngine.IsVerified(form));

                engine.TearDownTaskDialog(form);
                Assert.Empty(form.Controls.Find("LABEL_MAIN_INSTRUCTION", true));
                Assert.Null(WinTaskDialogLayoutEngine.FindCommandButton(form, "Disk"));
            }

            string none;
            Assert.False(WinTaskDialogLayoutEngine.TryGetCommandId(new Button { Tag = "OK" }, out none));
        }

        [Fact]
        public void CommandLinkButton_SizesToItsTextAndClicks()
        {
            var link = new CommandLinkButton(new CommandLink("Disk", "Export to disk", "Writes an MP4 file to a folder of your choice", false));
            int clicks = 0;
            link.Click += (s, e) => clicks++;
            Size wide = link.GetPreferredSize(new Size(600, 0));
            Size narrow = link.GetPreferredSize(new Size(150, 0));
            link.NoGlyph = true;
            Size noGlyph = link.GetPreferredSize(new Size(600, 0));
            Assert.True(narrow.Width <= 150 && narrow.Width < wide.Width);
            Assert.True(noGlyph.Width < wide.Width);
            // Without a glyph the text still starts after the left padding, as OnLayout places it.
            link.Padding = new Padding(link.Padding.Left + 20, link.Padding.Top, link.Padding.Right, link.Padding.Bottom);
            Assert.Equal(noGlyph.Width + 20, link.GetPreferredSize(new Size(600, 0)).Width);
            link.PerformClick();
            link.Enabled = false;
            link.PerformClick();
            Assert.Equal(1, clicks);
        }

        [Fact]
        public void StackPanel_StacksItsControls()
        {
            var panel = new StackPanel { Size = new Size(200, 100) };
            var first = new Button { Height = 30, Width = 40 };
            var second = new Button { Height = 20, Width = 50 };
            panel.Controls.Add(first);
            panel.Controls.Add(second);
            Assert.Equal(new Rectangle(0, 0, 200, 30), first.Bounds);
            Assert.Equal(new Rectangle(0, 30 + first.Margin.Bottom, 200, 20), second.Bounds);

            panel.Orientation = Orientation.Horizontal;
            Assert.Equal(new Rectangle(0, 0, 200, 100), first.Bounds);
            Assert.Equal(new Rectangle(200 + first.Margin.Right, 0, 200, 100), second.Bounds);
        }

        [Fact]
        public void LabelMenu_ReportsEveryChangeOfItsItems()
        {
            var menu = new LabelMenu();
            var changes = new List<string>();
            menu.MenuItems.IndexChanged += (s, e) => changes.Add(e.OldIndex + ">" + e.NewIndex + ":" + ((Label)e.Object).Text);
            Label live = new Label { Text = "Live" }, search = new Label { Text = "Search" }, export = new Label { Text = "Export" };
            menu.MenuItems.Add(live);
            menu.MenuItems.Add(search);
            menu.MenuItems.Insert(0, export);
            menu.MenuItems.SetIndexOf(export, 2);
            menu.MenuItems.Remove(live);

            Assert.Equal(new[] { "-1>0:Live", "-1>1:Search", "-1>0:Export", "0>2:Export", "0>-1:Live" }, changes);
            Assert.Equal(new[] { search, export }, menu.MenuItems.Cast<Label>());

            // Colours, underlining and font reach the labels at once, not on the next hover.
            menu.MenuItemColor = Color.Teal;
            menu.LinkBehavior = LinkBehavior.AlwaysUnderline;
            Assert.Equal(Color.Teal, search.ForeColor);
            Assert.True(search.Font.Underline);
            menu.Font = new Font(menu.Font.FontFamily, 14);
            Assert.Equal(14, search.Font.Size);
        }

        [Fact]
        public void ColorPicker_ReportsColorChanges()
        {
            using (var picker = new PressablePicker())
            {
                int changes = 0;
                picker.ColorChanged += (s, e) => changes++;
                picker.SelectedColor = Color.FromArgb(255, 255, 0, 0);
                Assert.Equal(Color.FromArgb(255, 255, 0, 0).ToArgb(), picker.SelectedColor.ToArgb());
                picker.SelectedColor = Color.FromArgb(255, 255, 0, 0);
                picker.SelectedColor = Color.FromArgb(128, 255, 0, 0);
                Assert.Equal(128, picker.SelectedColor.A);
                Assert.Equal(2, changes);

                // Inside a 20-pixel border the wheel ends at 147, and the alpha bar fills the room
                // below it, down to the border.
                picker.Size = new Size(200, 200);
                picker.BorderWidth = 20;
                picker.Press(130, 165);
                Assert.InRange(picker.SelectedColor.A, 200, 254);
            }
        }

        private class PressablePicker : ColorPicker
        {
            public void Press(int x, int y)
            {
                OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
            }
        }
    }
}
