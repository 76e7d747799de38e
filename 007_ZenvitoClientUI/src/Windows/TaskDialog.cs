namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.Windows;
	using System.Windows.Controls;
	using System.Windows.Forms.Integration;
	using System.Windows.Input;
	using System.Windows.Media;

	/// <summary>
	/// A task dialog page for WPF. Pressing one of its buttons executes a routed command whose
	/// parameter is the button's id: DialogCommands.Cancel or Close for those two, else the dialog's
	/// own Answer command; CommandExecuted and CommandCanExecute pass them on. A WinTaskDialogBase
	/// is laid out with WinTaskDialogLayoutEngine on a WinForms form, and that form, like a
	/// CustomWinTaskDialog, is hosted in a WindowsFormsHost.
	/// </summary>
	public class TaskDialog : ContentControl
	{
		/// <summary>The command of every button other than Cancel and Close.</summary>
		public static readonly RoutedCommand Answer = new RoutedCommand("Answer", typeof(TaskDialog));

		public event ExecutedRoutedEventHandler CommandExecuted;
		public event CanExecuteRoutedEventHandler CommandCanExecute;

		public TaskDialog()
		{
			IsCloseAllowed = true;
			foreach (var command in new ICommand[] { Answer, DialogCommands.Cancel, DialogCommands.Close })
				CommandBindings.Add(new CommandBinding(command, OnCommandExecuted, OnCommandCanExecute));
		}

		public TaskDialog(WinTaskDialogBase dialog)
			: this()
		{
			var form = new System.Windows.Forms.Form { TopLevel = false };
			var engine = new WinTaskDialogLayoutEngine();
			int width = engine.CalculateWidth(dialog);
			int height = engine.CalculateHeight(dialog, width);
			engine.BuildTaskDialog(dialog, form, new System.Drawing.Rectangle(0, 0, width, height));
			form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			Host(form);
		}

		public TaskDialog(CustomWinTaskDialog dialog)
			: this()
		{
			dialog.TopLevel = false;
			dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			Host(dialog);
		}

		/// <summary>The icon of the window that shows the page.</summary>
		public ImageSource Icon { get; set; }

		/// <summary>Whether the window that shows the page may be closed by the user; true by default.</summary>
		public bool IsCloseAllowed { get; set; }

		/// <summary>
		/// Shows the page in a modal window of its own, until the window is closed or a button
		/// answers.
		/// </summary>
		public bool? ShowDialog()
		{
			var window = new Window { Content = this, SizeToContent = SizeToContent.WidthAndHeight, Icon = Icon, Title = Name };
			ExecutedRoutedEventHandler answered = (sender, e) => window.DialogResult = !(DialogCommands.Cancel.Equals(e.Command) || DialogCommands.Close.Equals(e.Command));
			window.Closing += (sender, e) => e.Cancel = window.DialogResult == null && !IsCloseAllowed;
			CommandExecuted += answered;
			try
			{
				return window.ShowDialog();
			}
			finally
			{
				CommandExecuted -= answered;
				window.Content = null;
			}
		}

		private void Host(System.Windows.Forms.Form form)
		{
			WinTaskDialogLayoutEngine.HookButtonClickHandler(form, Button_Click);
			form.Visible = true;
			var host = new WindowsFormsHost { Child = form, Width = form.Width, Height = form.Height };
			// The layout engine grows or shrinks the form when the chevron expands or collapses the
			// details; the host follows the form.
			foreach (var chevron in form.Controls.Find("BUTTON_CHEVRON", true))
				((ChevronButton)chevron).ExpandedChanged += (sender, e) => host.Height = form.Height;
			Content = host;
		}

		private void Button_Click(object sender, EventArgs e)
		{
			string id;
			if (!WinTaskDialogLayoutEngine.TryGetCommandId(sender as System.Windows.Forms.Control, out id))
				return;
			RoutedCommand command = Answer;
			if (id == DialogCommands.Cancel.Name)
				command = DialogCommands.Cancel;
			else if (id == DialogCommands.Close.Name)
				command = DialogCommands.Close;
			if (command.CanExecute(id, this))
				command.Execute(id, this);
		}

		private void OnCommandExecuted(object sender, ExecutedRoutedEventArgs e)
		{
			var handler = CommandExecuted;
			if (handler != null)
				handler(this, e);
		}

		private void OnCommandCanExecute(object sender, CanExecuteRoutedEventArgs e)
		{
			e.CanExecute = true;
			var handler = CommandCanExecute;
			if (handler != null)
				handler(this, e);
		}
	}
}
