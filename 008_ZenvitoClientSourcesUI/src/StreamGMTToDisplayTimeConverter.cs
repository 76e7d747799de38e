using System;
using System.Windows.Data;
using System.Globalization;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Converts the GMT time to the display time used.
    /// </summary>
    public class StreamGMTToDisplayTimeConverter : IValueConverter
    {
        /// <summary>
        /// Converts GMT time to the display time used.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="targetType">Type of the target.</param>
        /// <param name="parameter">The parameter.</param>
        /// <param name="culture">The culture.</param>
        /// <returns>The display time in the used type.</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            DateTime time = DateTime.MinValue;
            if (value == null)
                return Binding.DoNothing;
            // Parsing value.ToString() accepts both DateTime values and strings, but it uses the
            // current thread culture, not the culture argument. On failure, Binding.DoNothing
            // leaves the target value unchanged instead of clearing it.
            if (DateTime.TryParse(value.ToString(), out time) == false)
                return Binding.DoNothing;

            // The source value is taken as GMT and moved into whichever format is currently
            // selected, so a change of selection only shows up when the binding updates.
            return ApplicationTimeFormat.ConvertTime((IStream)null, time, ClientTimeFormat.GMTTime, ApplicationTimeFormat.SelectedTimeFormat);
        }

        /// <summary>
        /// Converts the back.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="targetType">Type of the target.</param>
        /// <param name="parameter">The parameter.</param>
        /// <param name="culture">The culture.</param>
        /// <returns>The GMT time from the display type.</returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            DateTime time = DateTime.MinValue;
            if (value == null)
                return Binding.DoNothing;
            if (DateTime.TryParse(value.ToString(), out time) == false)
                return Binding.DoNothing;

            // This mirrors Convert with source and target formats swapped, so edited display times
            // are stored back as GMT.
            return ApplicationTimeFormat.ConvertTime((IStream)null, time, ApplicationTimeFormat.SelectedTimeFormat, ClientTimeFormat.GMTTime);
        }
    }
}
