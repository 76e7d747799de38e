using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// Class that derives from a TextBox to validate its text against a custom regular expression.  Inherits behavior from TextBox.
	/// </summary>
	public class RegexTextBox : TextBox
	{
		#region Constructors
		public RegexTextBox()
		{
		}
		#endregion

		#region DependencyProperties
		/// <summary>
		/// Identifies the <see cref="Pattern"/> CLR property by wrapping a WPF 
		/// <see cref="DependencyProperty"/>.
		/// </summary>
		public static readonly DependencyProperty PatternProperty =
			DependencyProperty.Register(
			"Pattern",
			typeof(string),
			typeof(RegexTextBox),
			new FrameworkPropertyMetadata(
			null,
			FrameworkPropertyMetadataOptions.None,
			new PropertyChangedCallback(Pattern_Changed)));

		/// <summary>
		/// Identifies the <see cref="Regex"/> CLR property by wrapping a WPF 
		/// <see cref="DependencyProperty"/>.
		/// </summary>
		public static readonly DependencyProperty RegexProperty =
			DependencyProperty.Register(
			"Regex",
			typeof(Regex),
			typeof(RegexTextBox),
			new FrameworkPropertyMetadata(
			null,
			FrameworkPropertyMetadataOptions.AffectsRender,
			new PropertyChangedCallback(Regex_Changed)));

		/// <summary>
		/// Identifies the <see cref="IsValid"/> CLR property by wrapping a WPF 
		/// <see cref="DependencyProperty"/>.
		/// </summary>
		private static readonly DependencyPropertyKey IsValidPropertyKey =
			DependencyProperty.RegisterReadOnly(
			"IsValid",
			typeof(bool),
			typeof(RegexTextBox),
			new FrameworkPropertyMetadata(
			true,
			FrameworkPropertyMetadataOptions.AffectsRender));
		/// <summary>
		/// Identifies the <see cref="IsValid"/> CLR property by wrapping a WPF 
		/// <see cref="DependencyProperty"/>.
		/// </summary>
		public static readonly DependencyProperty IsValidProperty =
			IsValidPropertyKey.DependencyProperty;

		#endregion


		#region Properties

		/// <summary>
		/// Gets or sets the Pattern.
		/// </summary>
		/// <value>The Pattern. Defaults to null.</value>
		public String Pattern
		{
			get { return GetValue(PatternProperty) as string; }
			set { SetValue(PatternProperty, value); }
		}

		private bool _flag = false;

		/// <summary>
		/// <see cref="DependencyProperty.PropertyChangedCallback"/> for the <see cref="Pattern"/> CLR property.
		/// </summary>
		/// <param name="sender">Object sending this event.</param>
		/// <param name="e">Event data for this event.</param>
		private static void Pattern_Changed(object sender, DependencyPropertyChangedEventArgs e)
		{
			// Pattern and Regex mirror each other; _flag stops the change callback of the one from
			// re-entering the other's while it is being set.
			var textBox = sender as RegexTextBox;
			if (textBox != null)
			{
				if (textBox._flag == false)
				{
					textBox._flag = true;

					// A null or empty pattern clears the Regex, so validation then accepts all
					// text.
					if (String.IsNullOrEmpty(e.NewValue as string))
					{
						textBox.Regex = null;
					}
					else
					{
						var options = RegexOptions.Compiled | RegexOptions.CultureInvariant;
						// MaxLines above one makes ^ and $ match at each line; otherwise
						// Singleline lets . match a newline as well.
						if (textBox.MaxLines > 1)
						{
							options |= RegexOptions.Multiline;
						}
						else
						{
							options |= RegexOptions.Singleline;
						}

						// An invalid pattern throws ArgumentException here, with _flag still true,
						// so later Pattern and Regex changes on this box would skip their sync.
						textBox.Regex = new Regex(e.NewValue as string, options);
					}

					textBox.Validate();

					textBox._flag = false;
				}
			}
		}

		/// <summary>
		/// Gets or sets the Regular Expression.
		/// </summary>
		/// <value>The 'compiled and cultureinvariant' Regex. Defaults to null.</value>
		public Regex Regex
		{
			get { return GetValue(RegexProperty) as Regex; }
			set { SetValue(RegexProperty, value); }
		}

		/// <summary>
		/// <see cref="DependencyProperty.PropertyChangedCallback"/> for the <see cref="Regex"/> CLR property.
		/// </summary>
		/// <param name="sender">Object sending this event.</param>
		/// <param name="e">Event data for this event.</param>
		private static void Regex_Changed(object sender, DependencyPropertyChangedEventArgs e)
		{
			// Setting Regex directly writes its pattern text back to Pattern; the options of that
			// Regex are kept as given and not rebuilt from MaxLines.
			var textBox = sender as RegexTextBox;
			if (textBox != null)
			{
				if (textBox._flag == false)
				{
					textBox._flag = true;

					if (e.NewValue == null)
					{
						textBox.SetValue(PatternProperty, null);
					}
					else
					{
						textBox.SetValue(PatternProperty, (e.NewValue as Regex).ToString());
					}

					textBox.Validate();

					textBox._flag = false;
				}
			}
		}

		/// <summary>
		/// Gets a value indicating whether the 
		/// input text currently matches the user regex.
		/// </summary>
		/// <returns>
		/// True if there is a match; otherwise, false.
		/// </returns>
		public bool IsValid
		{
			get { return (bool)GetValue(IsValidProperty); }
			private set { SetValue(IsValidPropertyKey, value); }
		}
		#endregion


		#region Overrides

		/// <summary>
		/// Validates input based on user regex.
		/// </summary>
		/// <param name="e">Event data for this event.</param>
		protected override void OnTextChanged(TextChangedEventArgs e)
		{
			Validate();
			base.OnTextChanged(e);
		}
		#endregion

		#region Public and Private Methods
		/// <summary>
		/// Validates the text in the TextBox based on the Regex.
		/// If there is no regex, IsValid is true.
		/// </summary>
		private void Validate()
		{
			// Read once so the null check and the match use the same instance.
			var regex = Regex;
			if (regex != null)
			{
				IsValid = regex.IsMatch(this.Text);
			}
			else
			{
				IsValid = true;
			}
		}
		#endregion
	}
}
