/*
 * Wraps a DateTime and converts it to and from one fixed ISO 8601 style text pattern with
 * millisecond precision, using invariant culture. Equality, ordering, hashing and the comparison
 * operators all read the wrapped DateTime, so they agree with one another; like DateTime, they
 * compare ticks and ignore Kind.
 */
namespace TelviRex
{
    using System;
    using System.Globalization;
    using System.Linq;

    /// <summary>
    /// Data representation of a time from the media server.
    /// Converts ISO 8601 string in "yyyy-mm-ddThh:mm:ss.fff" format to a DateTime.  Values of the format "1999-12-31T23:59:59.999" are local time.
    /// </summary>
    public struct TelviRexTime : IComparable<TelviRexTime>, IEquatable<TelviRexTime>
    {
        #region Private Static Properties
        /// <summary>
        /// Quoted literals fix the separators whatever the culture; exactly three fraction digits
        /// are required, so text with two digits or none fails to parse, and no time zone suffix is
        /// accepted.
        /// </summary>
        private const string format = "yyyy'-'MM'-'dd'T'HH':'mm':'ss'.'fff";
        #endregion Private Static Properties

        #region Private Fields
        private DateTime _time;
        #endregion Private Fields

        #region Public Properties
        public DateTime Time { get { return _time; } }
        #endregion Public Properties

        #region Public Constructors
        public TelviRexTime(string time)
        {            
            // Throws FormatException on any mismatch and ArgumentNullException on null; the result
            // has Kind Unspecified because no styles are passed.
            _time = DateTime.ParseExact(time, format, CultureInfo.InvariantCulture);
        }

        public TelviRexTime(long time)
        {
            // The count is read as a UTC file time, giving Kind Utc; a negative value throws
            // ArgumentOutOfRangeException.
            _time = DateTime.FromFileTimeUtc(time);
        }

        public TelviRexTime(DateTime time)
        {
            this._time = time;
        }
        #endregion Public Constructors

        #region Public Methods

        public long ToFileTimeUtc()
        {
            return _time.ToFileTime();
        }

        public override string ToString()
        {
            // The "fff" specifier truncates sub-millisecond ticks, so formatting and then parsing
            // can return a slightly earlier value.
            return Time.ToString(format);
        }
        #endregion Public Methods

        #region Public Operators

        public static bool operator ==(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time.Equals(t2.Time);
        }

        public static bool operator !=(TelviRexTime t1, TelviRexTime t2)
        {
            return !(t1.Time.Equals(t2.Time));
        }

        public static bool operator <(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time < t2.Time;
        }

        public static bool operator >(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time > t2.Time;
        }

        public static bool operator <=(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time <= t2.Time;
        }

        public static bool operator >=(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time >= t2.Time;
        }

        public static TimeSpan operator +(TelviRexTime t1, TelviRexTime t2)
        {
            return new TimeSpan(t1.Time.Ticks + t2.Time.Ticks);
        }

        public static TimeSpan operator -(TelviRexTime t1, TelviRexTime t2)
        {
            return t1.Time - t2.Time;
        }
        #endregion Public Operators

        #region Public Methods

        public int CompareTo(TelviRexTime other)
        {
            return this._time.CompareTo(other._time);
        }

        public override bool Equals(object obj)
        {
            // Exact type test: only a boxed TelviRexTime can match, while a raw DateTime or null
            // gives false.
            if (obj != null && obj.GetType() == typeof(TelviRexTime))
            {
                return Equals((TelviRexTime)obj);
            }
            return false;
        }

        public bool Equals(TelviRexTime other)
        {
            return this.Time.Equals(other.Time);
        }

        /// <summary>
        /// Hashes the same DateTime that Equals compares, so equal values always hash alike.
        /// </summary>
        public override int GetHashCode()
        {
            return Time.GetHashCode();
        }
        #endregion Public Methods
    }
}
