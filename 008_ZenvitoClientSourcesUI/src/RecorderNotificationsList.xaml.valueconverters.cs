/*
 * Two one-way WPF value converters turn a DataTransactionItemWrapper row into display values. The
 * first returns the field named by the binding parameter, or an image for the Alarmed field. The
 * second maps the RecorderEventType field to a resource string. Both return null when the value is
 * not a wrapper or the field is missing, and swallow exceptions so that a bad row shows blank
 * rather than failing the binding.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Zenvito.Client.Sources;
using System.Globalization;
namespace Zenvito.Client.Sources.UI
{ 
    class RecorderNotificationsValueConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value!= null &&  value is DataTransactionItemWrapper)
            {
                DataTransactionItemWrapper dt = value as DataTransactionItemWrapper;
                try
                {
                    // With no parameter, or one naming an absent field, the method falls through
                    // to return null.
                    if (parameter != null && dt.FieldNames.Contains(parameter.ToString()))
                    {
                        if (string.Compare(parameter.ToString(), "Alarmed", StringComparison.Ordinal) == 0)
                        {
                            // Only the exact, case-sensitive string "true" selects the alarmed
                            // image. "True", "1" or any other value shows the disarmed image.
                            if (dt[parameter.ToString()].ToString() == "true")
                                return new System.Windows.Media.Imaging.BitmapImage(new Uri("../../resources/RecorderEvent_Alarmed.png", UriKind.Relative));
                            else
                                return new System.Windows.Media.Imaging.BitmapImage(new Uri("../../resources/RecorderEvent_Disarmed.png", UriKind.Relative));
                        }
                        else
                            return dt[parameter.ToString()];
                    }
                }
                catch (Exception) { }
            }
            return null;
        }

        /// <summary>
        /// Editing is not supported, so bindings that use this converter must be one-way.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion
    }

    class RecorderNotificationsCategoryValueConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value != null && value is DataTransactionItemWrapper)
            {
                DataTransactionItemWrapper dt = value as DataTransactionItemWrapper;
                try
                {
                    // The field name is taken from the enum type's name, so the row must carry a
                    // field named RecorderEventType.
                    if (dt.FieldNames.Contains(typeof(RecorderEventType).Name.ToString()))
                    {
                        RecorderEventType eventType = RecorderEventType.Unknown;

                        try
                        {
                            // Enum.Parse here is case-sensitive and also accepts numeric strings.
                            // Any parse failure leaves eventType as Unknown, which maps to the
                            // Unknown label.
                            eventType =
                                (RecorderEventType)Enum.Parse(typeof(RecorderEventType), dt[typeof(RecorderEventType).Name.ToString()].ToString());
                        }
                        catch { }

                        switch (eventType)
                        {
                            case RecorderEventType.Motion: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_Motion;
                            case RecorderEventType.HardAlarm: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_HardAlarm;
                            case RecorderEventType.SoftAlarm: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_SoftAlarm;
                            case RecorderEventType.Trigger: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_Trigger;
                            case RecorderEventType.VideoLoss: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_VideoLoss;
                            case RecorderEventType.Manual: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_Manual;
                            case RecorderEventType.Serial: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_Serial;
                            default: return Zenvito.Client.Sources.UI.Properties.Resources.RecorderEventType_Unknown;
                        }
                    }
                }
                catch { }
            }
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion
    }
}
