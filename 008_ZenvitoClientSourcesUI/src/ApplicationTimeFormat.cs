using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

using Zenvito.Client.Sources.Data;
using Zenvito.Common;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Application level controller for time format.
    /// </summary>
    public static class ApplicationTimeFormat
    {
        #region SelectedTimeFormat
        /// <summary>
        /// Specifies the current time format staged to the application level.
        /// </summary>
        private static ClientTimeFormat _selectedTimeFormat = ClientTimeFormat.ClientLocalTime;

        /// <summary>
        /// Gets or sets the currently-selected time format for the application.
        /// </summary>
        public static ClientTimeFormat SelectedTimeFormat
        {
            get { return _selectedTimeFormat; }
            set
            {
                // The setter only raises SelectedTimeFormatChanged when the value actually
                // differs, so assigning the current format again notifies no one.
                if (_selectedTimeFormat != value)
                {
                    _selectedTimeFormat = value;
                    OnSelectedTimeFormatChanged();
                }
            }
        }
        #endregion

        #region SelectedTimeFormatChanged
        /// <summary>
        /// Provides synchronized raise for the SelectedTimeFormatChanged event.
        /// </summary>
        private static WeakMulticastDelegate _selectedTimeFormatChanged;

        /// <summary>
        /// Event triggered when the application level time format setting changes.
        /// </summary>
        public static event EventHandler SelectedTimeFormatChanged
        {
            // CombineUnique keeps a handler from being registered twice, so repeated subscription
            // still yields one call per change.
            add { _selectedTimeFormatChanged = WeakMulticastDelegate.CombineUnique(_selectedTimeFormatChanged, value); }
            remove { _selectedTimeFormatChanged = WeakMulticastDelegate.Remove(_selectedTimeFormatChanged, value); }
        }

        /// <summary>
        /// Handles raising the SelectedTimeFormatChanged event.
        /// </summary>
        private static void OnSelectedTimeFormatChanged()
        {
            // With no subscribers the delegate field is null, so the raise is skipped.
            if (_selectedTimeFormatChanged != null)
            {
                // The static class has no instance, so its Type is passed as the sender.
                _selectedTimeFormatChanged.InvokeSafe(typeof(ApplicationTimeFormat), EventArgs.Empty);
            }
        }

        #endregion

        #region ConvertTime
        /// <summary>
        /// Converts a date and time from one ClientTimeFormat to another
        /// using the bias of the given stream's source as the selected
        /// source's local time bias.
        /// </summary>
        /// <param name="stream">
        /// An IStream whose source is used as the source of local bias.
        /// </param>
        /// <param name="time">
        /// The time to be converted.
        /// </param>
        /// <param name="from">
        /// The time format of time.
        /// </param>
        /// <param name="to">
        /// The desired time format.
        /// </param>
        /// <returns>
        /// Returns a DateTime instance representing the requested
        /// time.
        /// </returns>
        public static DateTime ConvertTime(IStream stream, DateTime time, ClientTimeFormat from, ClientTimeFormat to)
        {
            IRecorder recorder = null;
            if (stream != null)
            {
                // A recorder source is checked before a transactional data source, so a source
                // implementing both uses the recorder's bias.
                if (stream.Source is IRecorder)
                {
                    recorder = stream.Source as IRecorder;
                    return ConvertTime(recorder, time, from, to);
                }

                if (stream.Source is ITransactionalDataSource)
                {
                    return ConvertTime(stream.Source as ITransactionalDataSource, time, from, to);
                }
            }

            // A null stream, or a source of neither kind, falls back to the client machine's own
            // UTC offset as the server bias.
            return ConvertTime((IRecorder)null, time, from, to);
        }


        /// <summary>
        /// Converts a date and time from one ClientTimeFormat to another
        /// using an ITransactionalDataSource's HostBias as the selected
        /// source's local time bias.
        /// </summary>
        /// <param name="tdHost">
        /// An ITransactionDataHost to be used as the source of local bias.
        /// </param>
        /// <param name="time">
        /// The time to be converted.
        /// </param>
        /// <param name="from">
        /// The time format of time.
        /// </param>
        /// <param name="to">
        /// The desired time format.
        /// </param>
        /// <returns>
        /// Returns a DateTime instance representing the requested
        /// time.
        /// </returns>
        public static DateTime ConvertTime(ITransactionalDataSource tdHost, DateTime time, ClientTimeFormat from, ClientTimeFormat to)
        {
            DateTime result = time;
            // The host bias is taken for the current moment, not for the time being converted, so
            // a time on the other side of a DST change uses today's offset. The tdHost argument
            // must not be null here.
            TimeSpan bias = tdHost.GetHostBiasForTime(DateTime.UtcNow);
            // An unlisted target format falls through and the input time is returned unchanged.
            switch (to)
            {
                case ClientTimeFormat.ClientLocalTime:
                    result = ConvertTimeToLocalTime(bias, time, from);
                    break;

                case ClientTimeFormat.GMTTime:
                    result = ConvertTimeToGMT(bias, time, from);
                    break;

                case ClientTimeFormat.ServerLocalTime:
                    result = ConvertTimeToServerTime(bias, time, from);
                    break;
            }

            return result;
        }


        /// <summary>
        /// Converts a date and time from one ClientTimeFormat to another
        /// using an IRecorder's RecorderLocalTimeBias as the server
        /// in question's local time bias.
        /// </summary>
        /// <param name="recorder">
        /// An IRecorder to be used as the source of local bias.
        /// </param>
        /// <param name="time">
        /// The time to be converted.
        /// </param>
        /// <param name="from">
        /// The time format of time.
        /// </param>
        /// <param name="to">
        /// The desired time format.
        /// </param>
        /// <returns>
        /// Returns a DateTime instance representing the requested
        /// time.
        /// </returns>
        public static DateTime ConvertTime(IRecorder recorder, DateTime time, ClientTimeFormat from, ClientTimeFormat to)
        {
            DateTime result = time;
            TimeSpan bias;
            if (recorder != null)
            {
                // A disconnected recorder is swapped for a registered source at the same address
                // and port, if the factory has one, so that a live connection supplies the bias.
                if (!recorder.IsConnected)
                {
                    IRecorder temp = SourceFactory.Instance.FindSource<IRecorder>(recorder.IPAddress, recorder.Port);
                    if (temp != null)
                        recorder = temp;
                }

                // don't check if temp has been found, because we're checking IsConnected so there's only two possibilities
                // 1) recorder is actually connected
                // 2) recorder should not have swapped with temp
                if (recorder.IsConnected)
                    bias = recorder.RecorderLocalTimeBias;
                else
                    bias = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now);
            }
            else
            {
                // Without a recorder the bias is the client's UTC offset, which makes server local
                // time equal to client local time.
                bias = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now);
            }

            switch (to)
            {
                case ClientTimeFormat.ClientLocalTime:
                    result = ConvertTimeToLocalTime(bias, time, from);
                    break;

                case ClientTimeFormat.GMTTime:
                    result = ConvertTimeToGMT(bias, time, from);
                    break;

                case ClientTimeFormat.ServerLocalTime:
                    result = ConvertTimeToServerTime(bias, time, from);
                    break;
            }

            return result;
        }
        #endregion

        #region ConvertDateToServerTime
        /// <summary>
        /// Converts a client-time date from GMT/Local to the target camera's
        /// Local time and returns a kind-corrected copy.
        /// </summary>
        /// <param name="serverLocalBias">
        /// The server's local time bias (from GMT)
        /// </param>
        /// <param name="date">
        /// A date in either GMT or local time
        /// </param>
        /// <param name="format">
        /// The given date's client time format type.
        /// </param>
        /// <returns>
        /// Returns a copy of the given date that has been converted to the server local time
        /// </returns>
        internal static DateTime ConvertTimeToServerTime(TimeSpan serverLocalBias, DateTime date, ClientTimeFormat format)
        {
            DateTime result = date;
            try
            {
                switch (format)
                {
                    case ClientTimeFormat.ClientLocalTime:
                        // The input is forced to Local kind whatever kind it carried, so
                        // ToUniversalTime applies the client's offset. For example, 10:00 local at
                        // UTC+2 gives 08:00 UTC, and a server bias of -5h then gives 03:00.
                        date = DateTime.SpecifyKind(date, DateTimeKind.Local);
                        date = date.ToUniversalTime();
                        date = DateTime.SpecifyKind(date + serverLocalBias, DateTimeKind.Local);
                        break;
                    case ClientTimeFormat.GMTTime:
                        // A GMT value is relabelled Local only so that the DST check below treats
                        // it as a wall-clock time, and the bias is added directly. For example,
                        // 08:00 GMT with a bias of +1h gives 09:00.
                        date = DateTime.SpecifyKind(date, DateTimeKind.Local);
                        date = date + serverLocalBias;
                        break;
                    case ClientTimeFormat.ServerLocalTime:
                        break;
                }

                // Handle Daylight changes
                bool currentDST = DateTime.Now.IsDaylightSavingTime();
                bool modifiedDST = date.IsDaylightSavingTime();

                // The bias reflects the DST state at the time of the call. If the result falls on
                // the other side of the client's DST boundary, the value is shifted by this year's
                // daylight delta, usually one hour.
                if (currentDST != modifiedDST)
                {
                    // DST has changed
                    if (currentDST)
                    {
                        // We've modified to standard,
                        // Need to subtract an hour
                        date = date.Subtract(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                    }
                    else
                    {
                        // We've modified to daylight saving, add an hour
                        date = date.Add(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                    }
                }

                // The result is always labelled Local, even though it holds server wall-clock
                // time.
                result = DateTime.SpecifyKind(date, DateTimeKind.Local);
            }
            catch (FormatException exFormat)
            {
                Console.WriteLine("ConvertTimeToServerTime Exception: {0}", exFormat.Message);
                // On a format error, the partly converted date is returned with its kind left as
                // it was.
                return date;
            }

            return result;
        }
        #endregion

        #region ConvertDateToLocalTime
        /// <summary>
        /// Converts a client-time date from GMT/Server Local to local time
        /// and returns a kind-corrected copy.
        /// </summary>
        /// <param name="serverLocalBias">
        /// The server's local time bias (from GMT)
        /// </param>
        /// <param name="date">
        /// A date in either GMT or local time
        /// </param>
        /// <param name="format">
        /// The given date's client time format type.
        /// </param>
        /// <returns>
        /// Returns a copy of the given date that has been converted to the client local time
        /// </returns>
        internal static DateTime ConvertTimeToLocalTime(TimeSpan serverLocalBias, DateTime date, ClientTimeFormat format)
        {
            DateTime result = date;
            try
            {
                switch (format)
                {
                    case ClientTimeFormat.GMTTime:
                        // GMT input is relabelled Utc so that ToLocalTime applies the client's
                        // offset rather than treating it as already local.
                        date = DateTime.SpecifyKind(date, DateTimeKind.Utc);
                        date = date.ToLocalTime();
                        break;
                    case ClientTimeFormat.ServerLocalTime:
                        date = DateTime.SpecifyKind(date, DateTimeKind.Utc);
                        // Subtracting the server bias recovers UTC. For example, 03:00 server time
                        // with a bias of -5h gives 08:00 UTC, which is 10:00 local at UTC+2.
                        date = date - serverLocalBias;
                        date = date.ToLocalTime();
                        break;
                    case ClientTimeFormat.ClientLocalTime:
                        break;
                }

                // Handle Daylight changes
                if (format == ClientTimeFormat.ServerLocalTime)
                {
                    bool currentDST = DateTime.Now.IsDaylightSavingTime();
                    bool modifiedDST = date.IsDaylightSavingTime();

                    if (currentDST != modifiedDST)
                    {
                        // DST has changed
                        if (currentDST)
                        {
                            // We've modified to standard,
                            // Need to subtract an hour
                            date = date.Subtract(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                        }
                        else
                        {
                            // We've modified to daylight saving, add an hour
                            date = date.Add(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                        }
                    }
                }

                result = DateTime.SpecifyKind(date, DateTimeKind.Local);
            }
            catch (FormatException exFormat)
            {
                Console.WriteLine("ConvertTimeToLocalTime Exception: {0}", exFormat.Message);
                return date;
            }

            return result;
        }
        #endregion

        #region ConvertDateToGMT
        /// <summary>
        /// Converts a client-time date from local time to gmt and returns
        /// a kind-corrected copy.
        /// </summary>
        /// <param name="serverLocalBias">
        /// The server's local time bias (from GMT)
        /// </param>
        /// <param name="date">
        /// A date in either GMT or local time
        /// </param>
        /// <param name="format">
        /// The given date's client time format type.
        /// </param>
        /// <returns>
        /// Returns a copy of the given date that has been converted to GMT
        /// </returns>
        internal static DateTime ConvertTimeToGMT(TimeSpan serverLocalBias, DateTime date, ClientTimeFormat format)
        {
            DateTime modified = date;
            try
            {
                switch (format)
                {
                    case ClientTimeFormat.ClientLocalTime:
                        date = DateTime.SpecifyKind(date, DateTimeKind.Local);
                        date = date.ToUniversalTime();
                        break;
                    case ClientTimeFormat.ServerLocalTime:
                        // The bias is subtracted without relabelling the kind. For example, 09:00
                        // server time with a bias of +1h gives 08:00 GMT.
                        date = date - serverLocalBias;
                        break;
                    case ClientTimeFormat.GMTTime:
                        break;
                }

                // Handle Daylight changes
                if (format == ClientTimeFormat.ServerLocalTime)
                {
                    bool currentDST = DateTime.Now.IsDaylightSavingTime();
                    // Here the DST state is read from the original input time rather than the
                    // converted one, and the signs are the reverse of the server-time conversion,
                    // so the two conversions undo each other.
                    bool originalDST = DateTime.SpecifyKind(modified, DateTimeKind.Local).IsDaylightSavingTime();

                    if (currentDST != originalDST)
                    {
                        // DST has changed
                        if (currentDST)
                        {
                            // We've modified to standard,
                            // Need to subtract an hour
                            date = date.Add(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                        }
                        else
                        {
                            // We've modified to daylight saving, add an hour
                            date = date.Subtract(TimeZone.CurrentTimeZone.GetDaylightChanges(DateTime.Now.Year).Delta);
                        }
                    }
                }

                // The result is always labelled Utc, whatever kind the input carried.
                modified = DateTime.SpecifyKind(date, DateTimeKind.Utc);
            }
            catch (FormatException exFormat)
            {
                Console.WriteLine("ConvertDateToGMT Exception: {0}", exFormat.Message);
                return date;
            }
            return modified;
        }
        #endregion
    }
}
