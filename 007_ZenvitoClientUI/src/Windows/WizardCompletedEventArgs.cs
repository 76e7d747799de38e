/*
 * Describes how a wizard run ended, as either a result string or the exception that stopped it,
 * never both, plus the routed event and source when given. Result throws InvalidOperationException
 * whenever Error is set. Cancelled is true for an error or for the Cancel or Close command name.
 */
namespace Zenvito.Client.UI.Windows
{
	using System;
	using System.Windows;
	using System.Windows.Controls;
	using System.Windows.Threading;

	public class WizardCompletedEventArgs : RoutedEventArgs
	{
		#region Constructors

		/// <summary>
		/// Constructors without a routed event leave RoutedEvent unset.
		/// </summary>
		public WizardCompletedEventArgs()
			: base() { }

		public WizardCompletedEventArgs(RoutedEvent routedEvent)
			: base(routedEvent) { }

		public WizardCompletedEventArgs(RoutedEvent routedEvent, object source)
			: base(routedEvent, source) { }

		public WizardCompletedEventArgs(string result)
		{
			this._result = result;
		}

		public WizardCompletedEventArgs(Exception error)
		{
			this._error = error;
		}

		public WizardCompletedEventArgs(string result, RoutedEvent routedEvent)
			: base(routedEvent)
		{
			this._result = result;
		}

		public WizardCompletedEventArgs(string result, RoutedEvent routedEvent, object source)
			: base(routedEvent, source)
		{
			this._result = result;
		}

		public WizardCompletedEventArgs(Exception error, RoutedEvent routedEvent)
			: base(routedEvent)
		{
			this._error = error;
		}

		public WizardCompletedEventArgs(Exception error, RoutedEvent routedEvent, object source)
			: base(routedEvent, source)
		{
			this._error = error;
		}

		#endregion Constructors

		#region Public Properties

		public string Result
		{
			get
			{
				if (this.Error != null) throw new InvalidOperationException();
				return _result;
			}
		}

		public Exception Error
		{
			get { return _error; }
		}

		public bool Cancelled
		{
			get
			{
				if (this.Error != null) return true;
				// Error was checked first, so reading Result here cannot throw.
				if ((Result == DialogCommands.Cancel.Name) ||
				    (Result == DialogCommands.Close.Name)) return true;

				return false;
			}
		}

		#endregion Public Properties

		#region Member Variables

		private readonly string _result;

		private readonly Exception _error;

		#endregion Member Variables
	}
}
