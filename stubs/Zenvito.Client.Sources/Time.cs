// Stand-in for the client SDK's time ranges (Zenvito.Time): a range with a start time.
using System;

namespace Zenvito.Time
{
    public interface ITimeRange
    {
        DateTime Start { get; }
    }

    /// <summary>
    /// A time range that starts at a fixed time (UTC) and runs up to now.
    /// </summary>
    public class FixedStartTimeRange : ITimeRange
    {
        public FixedStartTimeRange()
            : this(DateTime.UtcNow)
        {
        }

        public FixedStartTimeRange(DateTime start)
        {
            Start = start;
        }

        public DateTime Start { get; set; }

        /// <summary>The end of the range: now, as of the last synchronisation.</summary>
        public DateTime End { get; private set; }

        /// <summary>Moves the end of the range to the current time.</summary>
        public void SynchronizeWithNow()
        {
            End = DateTime.UtcNow;
        }
    }
}
