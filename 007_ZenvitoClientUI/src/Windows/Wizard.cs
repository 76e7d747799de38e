/*
 * Runs a multi-page wizard. A subclass supplies each page from GetNextPage, and the wizard places
 * that page in a host container, listens for the page's commands and moves on until no next page
 * comes back or a Cancel or Close result arrives. Run() builds its own Window as the host, blocks
 * in ShowDialog and then returns the final result string or rethrows a recorded exception.
 * Run(container) uses a caller's container instead and reports the outcome through the
 * PreviewCompleted and Completed events. Pages change only in Page_Completed, and every finished
 * page is pushed on the Pages stack. WizardEndRun and WizardHandleException end a run by resetting
 * IsRunning, IsModal and the host, so the same instance can be started again.
 */
namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.CodeDom.Compiler;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Diagnostics.CodeAnalysis;
	using System.Windows;
	using System.Windows.Controls;
	using System.Windows.Controls.Primitives;
	using System.Windows.Forms.Integration;
	using System.Windows.Input;
	using System.Windows.Media;

	using Zenvito.Client.UI.Windows.Properties;

	/// <summary>
	///     Summary description for Wizard.
	/// </summary>
	public abstract class Wizard : DependencyObject
	{
		#region Dependency Properties

		public static readonly DependencyProperty DataProperty;
		public static readonly DependencyPropertyKey DataPropertyKey;

		public static readonly DependencyProperty NameProperty;
		public static readonly DependencyProperty DescriptionProperty;
		public static readonly DependencyProperty IconProperty;

		public static readonly DependencyProperty WidthProperty;
		public static readonly DependencyProperty HeightProperty;

		public static readonly DependencyProperty IsRunningProperty;
		private static readonly DependencyPropertyKey IsRunningPropertyKey;

		public static readonly DependencyProperty IsModalProperty;
		private static readonly DependencyPropertyKey IsModalPropertyKey;

		#endregion Dependency Properties

		#region Routed Events

		/// <summary>
		/// RaiseCompletedEvent invokes the stored handlers directly instead of routing them through
		/// an element tree, because Wizard is a DependencyObject and not a UIElement.
		/// </summary>
		public static readonly RoutedEvent PreviewCompletedEvent;
		public static readonly RoutedEvent CompletedEvent;

		#endregion Routed Events

		#region Member Variables

		/// <summary>
		/// True once a run has started, so the next start calls Clean to drop the previous run's
		/// page history, result and exception.
		/// </summary>
		private bool _isDirty;
		/// <summary>
		/// True only while WizardEndRun executes; ForcePageTransition and Close check it so that
		/// calls made from the end-of-run hooks don't start another transition.
		/// </summary>
		private bool _isClosing;

		private Stack<object> _pages;
		/// <summary>
		/// Last page returned by GetNextPage, kept before Page_Completed wraps it in a TaskDialog.
		/// </summary>
		private object _currentPage;
		/// <summary>
		/// Final result of the last run. It becomes the Close command name when an error ends the
		/// run, and Run reads it and then clears it.
		/// </summary>
		private string _result;
		private Exception _exception;
		/// <summary>
		/// Container that receives each page; in modal mode this is the Window built by Run.
		/// </summary>
		private object _host;
		/// <summary>
		/// Set only for a modal run, and released by CloseModalWindow or by the error handling.
		/// </summary>
		private Window _modalWindow;

		/// <summary>
		/// Backing delegates for the custom event accessors; RaiseCompletedEvent calls them itself.
		/// </summary>
		private WizardCompletedEventHandler _previewCompletedHandler;
		private WizardCompletedEventHandler _completedHandler;

		#endregion Member Variables

		#region Constructors

		public Wizard()
			: base() { }

		#endregion Constructors

		#region Public Methods

		/// <summary>
		///     Start this Wizard in modal mode.
		/// </summary>
		public string Run()
		{
			var modalWindow = new Window();

			// Update the window's size
			bool defaultWidth  = Double.IsNaN(this.Width);
			bool defaultHeight = Double.IsNaN(this.Height);

			// Copying NaN is allowed, and for a Window it means no fixed size on that axis.
			modalWindow.Width  = this.Width;
			modalWindow.Height = this.Height;

			     // Example: Width 500 with Height NaN gives SizeToContent.Height, a window fixed
			     // at 500 wide whose height follows the page.
			     if (defaultWidth && defaultHeight) modalWindow.SizeToContent = System.Windows.SizeToContent.WidthAndHeight;
			else if (defaultWidth)                  modalWindow.SizeToContent = System.Windows.SizeToContent.Width;
			else if (defaultHeight)                 modalWindow.SizeToContent = System.Windows.SizeToContent.Height;
			else                                    modalWindow.SizeToContent = System.Windows.SizeToContent.Manual;

			// Add a closing event handler to the modal window
			modalWindow.Closing += ModalWindow_Closing;

			// Start the wizard in modal mode
			WizardStartRun(modalWindow, modalWindow);

			// Show the window if an exception or cancel didn't occur during initialization
			if (String.IsNullOrEmpty(this._result) && (this._exception == null))
			{
				// A non-empty result here means startup already ended the run. For example,
				// WizardHandleException sets it to the Close name when OnWizardStartRun or the
				// first page fails, and then the window is never shown.
				try
				{
					// Blocks until the window closes, either because WizardEndRun sets
					// DialogResult or because the user closes it and ModalWindow_Closing allows
					// that.
					modalWindow.ShowDialog();
				}
				catch (Exception e)
				{
					WizardHandleException(e);
				}
			}

			// Close the window
			modalWindow.Close();
			modalWindow = null;

			// Return the execution result
			string         result    = this._result;
			// Both fields are copied and then cleared, so the next Run starts without them.
			Exception      exception = this._exception;

			this._result    = null;
			this._exception = null;

			// Rethrows only an exception that is still recorded. The modal error path clears it
			// after showing the ExceptionDialog, and in that case Run returns the Close name
			// instead.
			if (exception != null) throw exception;

			return result;
		}

		/// <summary>
		///     Start this Wizard in non-modal mode.
		/// </summary>
		/// <param name="container"></param>
		public void Run(object container)
		{
			// Non-modal: no window is created, WizardStartRun rejects a null container with
			// ArgumentNullException, and the outcome arrives only through PreviewCompleted and
			// Completed.
			WizardStartRun(null, container);
		}

		/// <summary>
		/// Completes the current page with the given result, as if the page had executed a command
		/// with that parameter. The lock covers only the IsRunning check, and the call is ignored
		/// while WizardEndRun is in progress.
		/// </summary>
		public void ForcePageTransition(string result)
		{
			lock (this)
			{
				if (!IsRunning) throw new InvalidOperationException(String.Format(Resources.Wizard_Error_CannotTransitionPageWhenNotRunning, this.Name));
			}

			if (!_isClosing) Page_Completed(CurrentPage, result);
		}

		/// <summary>
		/// Ends the run through Page_Completed with the Close command name, which WizardEndRun
		/// treats as a cancel.
		/// </summary>
		public void Close()
		{
			lock (this)
			{
				if (!IsRunning) throw new InvalidOperationException(String.Format(Resources.Wizard_Error_CannotTransitionPageWhenNotRunning, this.Name));
			}

			if (!_isClosing) Page_Completed(CurrentPage, DialogCommands.Close.Name);
		}

		/// <summary>
		/// Throws when the wizard isn't running; otherwise returns OnWizardCanClose, which is true
		/// by default.
		/// </summary>
		public bool CanClose()
		{
			lock (this)
			{
				if (!IsRunning) throw new InvalidOperationException(String.Format(Resources.Wizard_Error_CannotTransitionPageWhenNotRunning, this.Name));
			}

			return OnWizardCanClose();
		}

		#endregion Public Methods

		#region Protected Properties

		/// <summary>
		/// The private setter means only Page_Completed and Restart change which page is current.
		/// </summary>
		protected object CurrentPage
		{
			get { return _currentPage; }
			private set { _currentPage = value; }
		}

		/// <summary>
		/// History of finished pages with the most recent on top, created on first use.
		/// Page_Completed pushes onto it, and Clean and Restart empty it.
		/// </summary>
		protected Stack<object> Pages
		{
			get
			{
				if (_pages == null) _pages = new Stack<object>();
				return _pages;
			}
		}

		#endregion Protected Properties

		#region Public Properties

		public bool IsRunning
		{
			get { return (bool)GetValue(IsRunningProperty); }
			private set { SetValue(IsRunningPropertyKey, value); }
		}

		public bool IsModal
		{
			get { return (bool)GetValue(IsModalProperty); }
			private set { SetValue(IsModalPropertyKey, value); }
		}

		public string Name
		{
			get { return GetValue(NameProperty) as string; }
			set { SetValue(NameProperty, value); }
		}

		public string Description
		{
			get { return GetValue(DescriptionProperty) as string; }
			set { SetValue(DescriptionProperty, value); }
		}

		public ImageSource Icon
		{
			get { return GetValue(IconProperty) as ImageSource; }
			set { SetValue(IconProperty, value); }
		}

		/// <summary>
		/// NaN, the registered default, hands this axis to SizeToContent when Run builds the
		/// window.
		/// </summary>
		public double Width
		{
			get { return (double)GetValue(WidthProperty); }
			set { SetValue(WidthProperty, value); }
		}

		public double Height
		{
			get { return (double)GetValue(HeightProperty); }
			set { SetValue(HeightProperty, value); }
		}

		private object Host
		{
			get { return _host; }
			set { _host = value; }
		}

		#endregion Public Properties

		#region Constructors

		/// <summary>
		/// Runs once per type. Width and Height default to NaN, and IsRunning and IsModal are
		/// registered read-only with their keys kept private, so only Wizard can set them.
		/// </summary>
		static Wizard()
		{
			PreviewCompletedEvent = EventManager.RegisterRoutedEvent("PreviewCompleted", RoutingStrategy.Tunnel, typeof(WizardCompletedEventHandler), typeof(Wizard));
			CompletedEvent = EventManager.RegisterRoutedEvent("Completed", RoutingStrategy.Bubble, typeof(WizardCompletedEventHandler), typeof(Wizard));

			NameProperty = DependencyProperty.Register("Name", typeof(String), typeof(Wizard), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsParentMeasure | FrameworkPropertyMetadataOptions.AffectsParentArrange));
			DescriptionProperty = DependencyProperty.Register("Description", typeof(String), typeof(Wizard), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsParentMeasure | FrameworkPropertyMetadataOptions.AffectsParentArrange));
			IconProperty = DependencyProperty.Register("Icon", typeof(ImageSource), typeof(Wizard), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsParentMeasure | FrameworkPropertyMetadataOptions.AffectsParentArrange));

			WidthProperty = DependencyProperty.Register("Width", typeof(double), typeof(Wizard), new FrameworkPropertyMetadata(Double.NaN, FrameworkPropertyMetadataOptions.AffectsParentMeasure | FrameworkPropertyMetadataOptions.AffectsParentArrange));
			HeightProperty = DependencyProperty.Register("Height", typeof(double), typeof(Wizard), new FrameworkPropertyMetadata(Double.NaN, FrameworkPropertyMetadataOptions.AffectsParentMeasure | FrameworkPropertyMetadataOptions.AffectsParentArrange));

			IsRunningPropertyKey = DependencyProperty.RegisterReadOnly("IsRunning", typeof(bool), typeof(Wizard), new PropertyMetadata(false));
			IsRunningProperty = IsRunningPropertyKey.DependencyProperty;

			IsModalPropertyKey = DependencyProperty.RegisterReadOnly("IsModal", typeof(bool), typeof(Wizard), new PropertyMetadata(false));
			IsModalProperty = IsModalPropertyKey.DependencyProperty;
		}

		#endregion Constructors

		#region Events

		#region PreviewCompleted

		public event WizardCompletedEventHandler PreviewCompleted
		{
			// Handlers live in a private delegate instead of a routed-event store, because a
			// DependencyObject has no AddHandler.
			add    { this._previewCompletedHandler = (WizardCompletedEventHandler)Delegate.Combine(this._previewCompletedHandler, value); }
			remove { this._previewCompletedHandler = (WizardCompletedEventHandler)Delegate.Remove(this._previewCompletedHandler, value); }
		}

		#endregion PreviewCompleted

		#region Completed

		public event WizardCompletedEventHandler Completed
		{
			add    { this._completedHandler = (WizardCompletedEventHandler)Delegate.Combine(this._completedHandler, value); }
			remove { this._completedHandler = (WizardCompletedEventHandler)Delegate.Remove(this._completedHandler, value); }
		}

		#endregion Completed

		#endregion Events

		#region Internal Methods

		/// <summary>
		///     Get the next dialog to transition to.
		/// </summary>
		/// <param name="page"></param>
		/// <param name="result"></param>
		protected virtual object GetNextPage(object page, string result)
		{
			// Called with (null, null) for the first page. The default null makes Page_Completed
			// end the run as soon as it starts, so a subclass must override this to show any page.
			return null;
		}

		/// <summary>
		/// Called for each finished page before Cancel or Close handling and before GetNextPage. It
		/// is also called with a null page at start, and by Restart.
		/// </summary>
		protected virtual void OnWizardPageCompleted(object page, string result)
		{
		}

		/// <summary>
		/// Answers CanExecute for each command routed through a hosted TaskDialog; the default
		/// enables them all.
		/// </summary>
		protected virtual bool OnWizardCanExecute(object page, ICommand command, object parameter)
		{
			return true;
		}

		/// <summary>
		///     Called immediately before wizard initialization.
		/// </summary>
		protected virtual void OnWizardStartRun()
		{
		}

		/// <summary>
		///     Called immediately after the wizard has been cancelled.
		/// </summary>
		protected virtual void OnWizardCancelled()
		{
		}

		/// <summary>
		///     Called immediately before the wizard is to be closed.
		/// </summary>
		protected virtual void OnWizardEndRun(bool cancelled)
		{
		}

		/// <summary>
		///     Allows subclasses to perform the desired behavior when an exception residing
		///     in this wizard page is called.  This provides a way for certain types of
		///     exceptions to be handled without bringing down the dialog.
		/// </summary>
		/// <param name="e">The exception that occurred.</param>
		/// <returns>
		///     Returns true if the exception should be considered handled.  This will
		///     cause the wizard dialog to remain open.  Returns false if the exception
		///     should be considered unhandled; in this case, the wizard will close and
		///     the exception will be thrown or displayed.
		/// </returns>
		protected virtual bool OnWizardException(Exception e)
		{
			// With false, the default, WizardHandleException shows an ExceptionDialog. An
			// exception thrown by an override is swallowed and counts as false.
			return false;
		}

		protected virtual bool OnWizardCanClose()
		{
			// Consulted only by CanClose.
			return true;
		}

		#endregion Internal Methods

		#region Private Methods

		/// <summary>
		/// Requires a running wizard. It reports the current page as completed with a null result,
		/// empties the history and CurrentPage, then repeats the start sequence so that
		/// GetNextPage(null, null) picks the first page again; the old page is not pushed onto the
		/// history.
		/// </summary>
		protected void Restart()
		{
			lock (this)
			{
				if (!IsRunning) throw new InvalidOperationException(String.Format(Resources.Wizard_Error_WizardIsAlreadyRunning, this.Name));
			}

			OnWizardPageCompleted(CurrentPage, null);

			Pages.Clear();

			CurrentPage = null;

			OnWizardStartRun();
			Page_Completed(null, (string)null);
		}

		/// <summary>
		/// Drops history, result and exception. It is called at the next start when an earlier run
		/// left state behind, on cancel, and before an error is recorded.
		/// </summary>
		private void Clean()
		{
			Pages.Clear();
			this._result    = null;
			this._exception = null;

			this._isDirty = false;
		}

		/// <summary>
		/// Marks the wizard stopped, after which WizardStartRun accepts a new start.
		/// </summary>
		private void ResetState()
		{
			IsModal = false;
			IsRunning = false;

			this.Host = null;
		}

		/// <summary>
		/// Ends a modal run by setting DialogResult, which also closes the dialog window.
		/// </summary>
		private void CloseModalWindow(bool dialogResult)
		{
			if (_modalWindow != null)
			{
				// Unhooking first keeps the resulting close from re-entering ModalWindow_Closing
				// and WizardEndRun.
				_modalWindow.Closing -= ModalWindow_Closing;
				_modalWindow.DialogResult = dialogResult;
				_modalWindow = null;
			}
		}

		private void RaiseCompletedEvent(string result, Exception e)
		{
			WizardCompletedEventArgs args = null;

			// One args object carries either the exception or the result, and starts out labeled
			// PreviewCompleted.
			if (e != null) args = new WizardCompletedEventArgs(e, Wizard.PreviewCompletedEvent, this);
			else args = new WizardCompletedEventArgs(result, Wizard.PreviewCompletedEvent, this);

			// Copied to a local so the delegate that is checked is the same one that is called.
			var previewHandler = this._previewCompletedHandler;
			if (previewHandler != null)
			{
				try
				{
					// An exception in one handler is swallowed, but it also stops the remaining
					// handlers in that multicast delegate.
					previewHandler(this, args);
				}
				catch (Exception) { }
			}

			// A preview handler that sets Handled suppresses Completed. Otherwise the same args,
			// relabeled as CompletedEvent, go to the Completed handlers.
			if (!args.Handled)
			{
				args.RoutedEvent = Wizard.CompletedEvent;

				var handler = this._completedHandler;
				if (handler != null)
				{
					try
					{
						handler(this, args);
					}
					catch (Exception) { }
				}
			}
		}

		private void WizardStartRun(Window modalWindow, object host)
		{
			if (host == null) throw new ArgumentNullException(String.Format(Resources.Wizard_Error_HostingContainerIsNull, this.Name));

			// The check and the set happen under one lock, so when two starts race, one proceeds
			// and the other throws.
			lock (this)
			{
				if (this.IsRunning) throw new InvalidOperationException(String.Format(Resources.Wizard_Error_WizardIsAlreadyRunning, this.Name));
				this.IsRunning = true;
			}

			try
			{
				this.Host = host;

				this.IsModal = (modalWindow != null);
				_modalWindow = modalWindow;

				// The previous run's pages, result and exception are cleared only here, so they
				// stay readable until the wizard is started again.
				if (_isDirty) Clean();

				_isDirty = true;

				this.OnWizardStartRun();

				// With no current page, Page_Completed pushes nothing and asks GetNextPage(null,
				// null) for the first page.
				Page_Completed(null, (string)null);
			}
			catch (Exception e)
			{
				// Failures in the hooks or in hosting the first page go through
				// WizardHandleException instead of reaching the caller directly.
				WizardHandleException(e);
			}
		}

		/// <summary>
		/// Handler for a hosted TaskDialog's CommandExecuted. A string command parameter becomes
		/// the page result; any other parameter gives null.
		/// </summary>
		private void Page_Completed(object sender, ExecutedRoutedEventArgs e)
		{
			string result = null;
			if (e != null) result = e.Parameter as string;

			Page_Completed(sender, result);
		}

		private void Page_Completed(object page, string result)
		{
			try
			{
				// The page argument is overwritten, so a transition always acts on CurrentPage
				// whatever the caller passed.
				page = this.CurrentPage;

				if (page != null)
				{
					// If the page is a TaskDialog, then we unsubscribe ourselves from the Completed and CanExecute
					// events.
					if (page is TaskDialog)
					{
						var taskDialog = page as TaskDialog;
						taskDialog.CommandExecuted -= this.Page_Completed;
						taskDialog.CommandCanExecute -= this.Page_CanExecute;
					}

					// History grows by one per finished page; for example, after three pages
					// Pages.Count is 3 with the third on top.
					Pages.Push(page);
				}

				OnWizardPageCompleted(page, result);

				// Cancel and close both cause the wizard to close immediately.
				if ((result == DialogCommands.Cancel.Name) || (result == DialogCommands.Close.Name))
				{
					// Returns without calling GetNextPage, so no further page is created.
					WizardEndRun(result);

					return;
				}

				page = GetNextPage(page, result);
				CurrentPage = page;

				// If page is null then close the wizard.
				if (page == null)
				{
					// A null next page is a normal finish, and this page's result becomes the
					// wizard's result.
					WizardEndRun(result);

					return;
				}

				// Convert the page into a TaskDialog if it isn't already one
				if (page is WinTaskDialogBase)    page = new TaskDialog(page as WinTaskDialogBase);
				else if (page is CustomWinTaskDialog) page = new TaskDialog(page as CustomWinTaskDialog);

				// The wrapper is what gets hosted and subscribed, while CurrentPage keeps the
				// unwrapped page.
				HostPage(Host, page);
				// Makes WPF re-query CanExecute, so command buttons reflect the new page and
				// OnWizardCanExecute at once.
				CommandManager.InvalidateRequerySuggested();
			}
			catch (Exception e)
			{
				WizardHandleException(e);
			}
		}

		private void Page_CanExecute(object sender, CanExecuteRoutedEventArgs e)
		{
			e.CanExecute = OnWizardCanExecute(this.CurrentPage, e.Command, e.Parameter);
		}

		private void HostPage(object host, object page)
		{
			if (host == null) throw new ArgumentNullException("host", String.Format(Resources.Wizard_Error_HostingContainerIsNull, this.Name));
			if (page == null) throw new ArgumentNullException("page");

			if (page is TaskDialog)
			{
				var taskDialog = page as TaskDialog;

				// These subscriptions tie the page's commands to the next transition, and
				// Page_Completed removes them once the page finishes.
				taskDialog.CommandExecuted   += this.Page_Completed;
				taskDialog.CommandCanExecute += this.Page_CanExecute;

				if (_modalWindow != null)
				{
					// The dialog window takes the page's icon.
					_modalWindow.Icon = taskDialog.Icon;
				}
			}

			// Built before hosting, so the same message covers both an unsupported host and page
			// pair and a failure while inserting the page.
			var msg = String.Format(Resources.Wizard_Error_PageTransistion, this.Name, page.GetType(), host.GetType());

			bool notSupported = false;
			try
			{
				// Hosts are tested in this order and the first match wins. ContentPresenter,
				// ContentControl (which includes the modal Window), ItemsControl and navigation
				// Page accept any object; the other hosts reject pages that aren't a Visual or
				// UIElement.
				if (host is ContainerVisual)
				{
					var containerVisual = host as ContainerVisual;

					var visual = page as Visual;
					if (visual == null) notSupported = true;
					else
					{
						// Clearing first keeps exactly one page in the host.
						containerVisual.Children.Clear();
						containerVisual.Children.Add(visual);
					}
				}
				else if (host is ContentPresenter)
				{
					var contentPresenter = host as ContentPresenter;
					contentPresenter.Content = page;
				}
				else if (host is ContentControl)
				{
					var contentControl = host as ContentControl;
					contentControl.Content = page;
				}
				else if (host is ItemsControl)
				{
					var itemsControl = host as ItemsControl;
					itemsControl.Items.Clear();
					itemsControl.Items.Add(page);
				}
				else if (host is Decorator)
				{
					var decorator = host as Decorator;

					var element = page as UIElement;
					if (element == null) notSupported = true;
					else decorator.Child = element;
				}
				else if (host is System.Windows.Controls.Page)
				{
					var navPage = host as System.Windows.Controls.Page;
					navPage.Content = page;
				}
				else if (host is Panel)
				{
					var panel = host as Panel;

					var element = page as UIElement;
					if (element == null) notSupported = true;
					else
					{
						panel.Children.Clear();
						panel.Children.Add(element);
					}
				}
				else if (host is Popup)
				{
					var popup = host as Popup;

					var element = page as UIElement;
					if (element == null) notSupported = true;
					else popup.Child = element;
				}
				else if (host is ElementHost)
				{
					var elementHost = host as ElementHost;

					var element = page as UIElement;
					if (element == null) notSupported = true;
					else elementHost.Child = element;
				}
				else
				{
					// Any other host type is unsupported.
					notSupported = true;
				}
			}
			catch (Exception innerException)
			{
				throw new InvalidOperationException(msg, innerException);
			}

			if (notSupported)
			{
				throw new InvalidOperationException(msg);
			}
		}

		private void WizardEndRun(string result)
		{
			_isClosing = true;

			bool close = true;
			bool cancelled = false;

			// Cancel and Close both count as cancellation: the subclass is told, the history is
			// dropped, and a modal window closes with DialogResult false.
			if ((result == DialogCommands.Cancel.Name) || (result == DialogCommands.Close.Name))
			{
				close = false;
				cancelled = true;

				OnWizardCancelled();
				Clean();
			}

			// Set after Clean so it survives; for example, a cancel leaves Cancel's command name
			// as the value Run returns.
			this._result = result;

			OnWizardEndRun(cancelled);

			// Cleared before closing or notifying, so the modal caller and the Completed handlers
			// see a stopped wizard and may start it again.
			ResetState();

			// A modal run reports through Run's return value; only a non-modal run raises the
			// completion events.
			if (_modalWindow != null)
			{
				CloseModalWindow(close);
			}
			else
			{
				RaiseCompletedEvent(result, null);
			}

			_isClosing = false;
		}

		/// <summary>
		/// Runs when the window is closed by anything other than CloseModalWindow, which unhooks
		/// this handler first.
		/// </summary>
		private void ModalWindow_Closing(object sender, CancelEventArgs e)
		{
			try
			{
				var win = sender as Window;
				if (win != null)
				{
					var taskDialog = win.Content as TaskDialog;
					// A TaskDialog that disallows closing keeps the window open and the run going.
					if ((taskDialog != null) && (!taskDialog.IsCloseAllowed))
					{
						e.Cancel = true;
						return;
					}
				}

				WizardEndRun(DialogCommands.Close.Name);
			}
			catch (Exception ex)
			{
				WizardHandleException(ex);
			}
		}

		private void WizardHandleException(Exception e)
		{
			var isHandled = false;
			try
			{
				// Send an error trace
				Trace.WriteLine(String.Format("\nWizard Error ({0}): \n{1}", this.Name, e.Message));

				// Call any subclass exception handlers so that the subclass can
				// determine if there is some sort of handling that needs to occur.
				isHandled = OnWizardException(e);
			}
			catch (Exception) { }

			// The run's state is replaced by a Close result plus the exception, which lets Run
			// skip ShowDialog when the failure happened during start.
			Clean();
			this._result = DialogCommands.Close.Name;
			this._exception = e;

			// If an exception occurred and it wasn't handled by subclasses, display the exception
			// message box to the user.
			if (!isHandled)
			{
				var exceptionDialog = new ExceptionDialog(e);

				bool isDisplayed = false;
				if (this.IsModal)
				{
					// Display information about the error to the user
					if (_modalWindow != null)
					{
						// Unhooked so that closing the error display doesn't run WizardEndRun.
						_modalWindow.Closing -= ModalWindow_Closing;

						// A visible window is reused: its content becomes the ExceptionDialog, and
						// the wizard stays marked running until the user closes it.
						if (_modalWindow.IsVisible)
						{
							try
							{
								_modalWindow.SizeToContent = SizeToContent.WidthAndHeight;
								_modalWindow.Content = exceptionDialog;
								_modalWindow.Closing += (sender, args) =>
								{
									_modalWindow = null;
									ResetState();
								};
								isDisplayed = true;
							}
							catch (Exception) { }
						}
					}

					// If the window was never shown, as with a failure before ShowDialog in Run,
					// the error appears in its own dialog 400 wide, and the wizard is marked
					// stopped once that dialog closes.
					if (!isDisplayed)
					{
						_modalWindow = null;
						exceptionDialog.Width = 400;
						exceptionDialog.ShowDialog();
						ResetState();
					}

					// Cleared because the error has been shown, so Run returns instead of
					// rethrowing.
					this._exception = null;
				}
				else
				{
					// Non-modal: the error replaces the current page in the caller's host when
					// that works, and otherwise appears in a standalone dialog.
					CloseModalWindow(false);

					try
					{
						HostPage(Host, exceptionDialog);
						isDisplayed = true;
					}
					catch (Exception) { }

					if (!isDisplayed)
					{
						exceptionDialog.Width = 400;
						exceptionDialog.ShowDialog();
					}

					ResetState();
					// Completed handlers receive the exception in Error, so for them Cancelled is
					// true and Result throws.
					RaiseCompletedEvent(DialogCommands.Close.Name, e);
				}
			}
			else
			{
				// A handled exception still ends the run: no dialog is shown, but the wizard stops
				// and either closes a modal window or raises the events.
				ResetState();

				if (_modalWindow != null)
				{
					CloseModalWindow(false);
				}
				else
				{
					RaiseCompletedEvent(DialogCommands.Close.Name, e);
				}
			}
		}
		#endregion Private Methods
	}
}
