/*
 * Pairs a StreamParameters object with parsed TelviRexTime start and end values so a recording can
 * be measured, printed and range-checked. The constructor parses the StartTime and EndTime members
 * of the parameters, while the StreamParams setter and UpdateTimes parse the streamSession
 * strings; each of these throws when a string does not match TelviRexTime's fixed format.
 */
namespace TelviRex.Stream
{
    using TelviRex.Services.FileSystemQuery;
    using TelviRex.Services.VideoOutput;
    using System;
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Wrapper class for StreamParameters
    /// </summary>
    public class TelviRexStreamParameters
    {
        private string _reasonRecorded;
        private TelviRexTime _startTime;
        private TelviRexTime _endTime;
        private StreamParameters _streamParams;

        #region Public Properties

        /// <summary>
        /// Setting this reparses the start and end from streamSession, so both times must be in
        /// TelviRexTime's string format.
        /// </summary>
        public StreamParameters StreamParams
        {
            get
            { return _streamParams; }
            set
            {
                _streamParams = value;
                this.StartTime = new TelviRexTime(value.streamSession.startTime);
                this.EndTime = new TelviRexTime(value.streamSession.endTime);
            }
        }

        public TelviRexTime StartTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }

        public TelviRexTime EndTime
        {
            get { return _endTime; }
            set { _endTime = value; }
        }

        public TimeSpan Duration
        {
            // Negative when the end precedes the start; a start of 10:00:00.000 and an end of
            // 10:01:30.500 give 00:01:30.5000000.
            get { return EndTime - StartTime; }
        }

        public string ReasonRecorded
        {
            get { return _reasonRecorded; }
            set { _reasonRecorded = value; }
        }
        #endregion Public Properties

        #region Public Constructors
        public TelviRexStreamParameters(StreamParameters streamParams)
        {
            _streamParams = streamParams;
            this.StartTime = new TelviRexTime(streamParams.StartTime);
            this.EndTime = new TelviRexTime(streamParams.EndTime);
        }

        #endregion Public Constructors

        #region Public Methods

        /// <summary>
        /// Null input returns null rather than an empty array; an empty input gives an empty array,
        /// and the input order is kept.
        /// </summary>
        public static TelviRexStreamParameters[] Convert(StreamParameters[] streamParams)
        {
            if (streamParams == null)
            {
                return null;
            }

            List<TelviRexStreamParameters> p = new List<TelviRexStreamParameters>();
            foreach (var item in streamParams)
            {
                p.Add(new TelviRexStreamParameters(item));
            }
            return p.ToArray();
        }

        /// <summary>
        /// Writes the new strings into the session and reparses them, keeping the session text and
        /// the parsed fields in step.
        /// </summary>
        public void UpdateTimes(string startTime, string endTime)
        {
            this._streamParams.streamSession.startTime = startTime;
            this._streamParams.streamSession.endTime = endTime;
            this._startTime = new TelviRexTime(startTime);
            this._endTime = new TelviRexTime(endTime);
        }

        /// <summary>
        /// Position is a Windows file time turned into local time by FromFileTime; the range is
        /// inclusive at both ends, so a position equal to EndTime counts as inside.
        /// </summary>
        public bool Contains(long Position)
        {
            TelviRexTime pos = new TelviRexTime(DateTime.FromFileTime(Position));
            return pos >= this.StartTime && pos <= this.EndTime;
        }

        public bool Contains(TelviRexTime Position)
        {
            return Position >= this.StartTime && Position <= this.EndTime;
        }

        public override string ToString()
        {
            return "Start: " + this.StartTime.ToString() + ", End: " + this._endTime.ToString() + ", Duration: " + this.Duration.ToString();
        }
        #endregion Public Methods
    }
}
