using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// A RoutedUICommand that can be visible or not in a UI control, using the Visibility to the bind to the command.
	/// </summary>
	/// <remarks>
	/// Note that this class was designed for RibbonControl in the Microsoft ribbon that ships with VS 2010 (ie. Ofiice 2010 style).
	/// </remarks>
	[TypeConverter(typeof(System.Windows.Input.CommandConverter))]
	public class RoutedUICommandLink : RoutedUICommand, INotifyPropertyChanged
	{
		#region Constructors
		/// <summary>
		/// Parameterless form for XAML creation; Explanation stays null and IsVisible true.
		/// </summary>
		public RoutedUICommandLink()
		{
		}
		public RoutedUICommandLink(string text, string name, Type ownerType) :
			base(text, name, ownerType)
		{
		}
		/// <summary>
		/// Explanation is set on the field, so no PropertyChanged is raised during construction.
		/// </summary>
		public RoutedUICommandLink(string text, string explanation, string name, Type ownerType) :
			base(text, name, ownerType)
		{
			this._explanation = explanation;
		}

		public RoutedUICommandLink(string text, string name, Type ownerType, InputGestureCollection inputGestures) :
			base(text, name, ownerType, inputGestures)
		{
		}
		#endregion
		#region Properties, Private vars and Methods
		/// <summary>
		/// Get or set the explanation/description for the Hyperlink
		/// </summary>
		public string Explanation
		{
			get { return _explanation; }
			set
			{
				// Ordinal comparison; equal values, including null to null, raise no notification.
				if (!string.Equals(_explanation, value))
				{
					_explanation = value;
					OnPropertyChanged("Explanation");
				}
			}
		}
		private string _explanation;

		/// <summary>
		/// Hide the LinkText
		/// </summary>
		public bool IsVisible
		{
			get { return _visible; }
			set
			{
				if (_visible != value)
				{
					_visible = value;
					OnPropertyChanged("IsVisible");
				}
			}
		}
		private bool _visible = true;

		/// <summary>
		/// Explicit interface implementation: subscribers must go through INotifyPropertyChanged,
		/// as WPF bindings do.
		/// </summary>
		event PropertyChangedEventHandler INotifyPropertyChanged.PropertyChanged
		{
			add { _propertyChangedDelegate += value; }
			remove { _propertyChangedDelegate -= value; }
		}

		private PropertyChangedEventHandler _propertyChangedDelegate;

		/// <summary>
		/// Called when [property changed].
		/// </summary>
		protected virtual void OnPropertyChanged(string property)
		{
			// The delegate is read twice here, so an unsubscribe on another thread between check
			// and call could yield a null call.
			if (_propertyChangedDelegate != null)
				_propertyChangedDelegate(this, new PropertyChangedEventArgs(property));
		}
		#endregion
	}
}
