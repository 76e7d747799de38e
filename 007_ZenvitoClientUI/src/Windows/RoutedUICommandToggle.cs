using System;
using System.ComponentModel;
using System.Windows.Input;

namespace Zenvito.Client.UI.Windows
{
/// <summary>
/// A RoutedUICommand that toggles between simple text versus an image, and checked (on) versus unchecked (off), of a button.
/// </summary>

[TypeConverter(typeof(System.Windows.Input.CommandConverter))]
	public class RoutedUICommandToggle : RoutedUICommandLink
	{
		#region Constructors
		public RoutedUICommandToggle():
			base(){
    }		
		public RoutedUICommandToggle(string text, string name, Type ownerType) :
			base(text, name, ownerType)
		{
		}
		public RoutedUICommandToggle(string text, string explanation, string name, Type ownerType) :
			base(text, explanation, name, ownerType)
		{
	    }		
		/// <summary>
		/// disabledText is stored on the field, so no change notification is raised while the
		/// command is built.
		/// </summary>
		public RoutedUICommandToggle(string text, string disabledText, string explanation, string name, Type ownerType) :
			base(text, explanation, name, ownerType)
		{		    
			_disabledText = disabledText;
		}
		
		/// <summary>
		/// enabledContent can be any object, such as an image shown instead of the text while
		/// enabled.
		/// </summary>
		public RoutedUICommandToggle(string text, string disabledText, string explanation, string name, object enabledContent, Type ownerType) :
			base(text, explanation, name, ownerType)
		{
			_enabledContent = enabledContent;		    
			_disabledText = disabledText;
	    }		
		
		public RoutedUICommandToggle(string text, string name, Type ownerType, InputGestureCollection inputGestures) :
			base(text, name, ownerType, inputGestures)
		{
		}
		#endregion

		#region Properties, Private vars and Methods
		
		/// <summary>
	  /// Enabled content
	  /// </summary>
	  public object EnabledContent
	  {
		  get { return _enabledContent; }
		  set
		  {
			  // Reference comparison: a new but equal object still counts as a change and
			  // notifies.
			  if (_enabledContent != value)
			  {
				  _enabledContent = value;
				  OnPropertyChanged("EnabledContent");
			  }
		  }
	  }
		private object _enabledContent;
		
		/// <summary>
		/// Checked status.
		/// This is used to see if the command/button is checked (pressed) or not.
		/// </summary>
		public bool IsChecked
		{
			get { return _isChecked; }
			set
			{
			  if (_isChecked != value)
			  {
				    _isChecked = (bool) value;
						OnPropertyChanged("IsChecked");
        }
      }
    }
		private bool _isChecked;

		/// <summary>
		/// Disabled Text too.  If not null or empty use this property vs the Explanation in the Derived/Base class
    /// </summary>
		public String DisabledText
		{
			get { return _disabledText; }
			set
			{
				// String equality by value, so assigning equal text raises no notification.
				if (_disabledText != value)
				{
					_disabledText = value;
					OnPropertyChanged("DisabledText");
				}
			}
		}
		private string _disabledText;
		#endregion
	}
}
