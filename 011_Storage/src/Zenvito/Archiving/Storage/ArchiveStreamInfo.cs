using System;
using System.Collections.Generic;

namespace Zenvito.Archiving.Storage {
	
	/// <summary>
	/// A stream inside an archive. This stream can span accross multiple files in archive.
	/// </summary>
	[Serializable]
	public class ArchiveStreamInfo {
		
		// attributes
		private StreamType _type;
		private int _id;
		private string _name;
		private long _minSampleTime;
		private long _maxSampleTime;
		private List<ArchiveStreamSegmentInfo> _segments;
		
		// constructors
		private ArchiveStreamInfo () : base() {
			_segments = new List<ArchiveStreamSegmentInfo>(16);
		}

		public ArchiveStreamInfo (StreamType type, int id, string name, long minSampleTime, long maxSampleTime) : this() {
			_type = type;
			_id = id;
			_name = name;
			_minSampleTime = minSampleTime;
			_maxSampleTime = maxSampleTime;
		}

		// access
		public StreamType Type { 
			get  {
				return _type;
			}
		}

		public int StreamID { 
			get  {
				return _id;
			}
		}

		public string Name { 
			get  {
				return _name;
			}
		}

		public long MinimumSampleTime { 
			get  {
				return _minSampleTime;
			}
		}

		public long MaximumSampleTime { 
			get  {
				return _maxSampleTime;
			}
		}

		//
		/// <summary>
		/// Adds a new segment to current stream
		/// </summary>
		/// <param name="segment">The new segment.</param>
		//
		public void AddSegment (ArchiveStreamSegmentInfo segment) {
			// The first segment starts at the stream minimum. Each later segment starts one tick
			// after the previous segment's last sample, so segments never overlap. Example:
			// previous last sample 500 gives a new minimum of 501.
			if (_segments.Count == 0) {
				segment.MinimumSampleTime = _minSampleTime;
			} else {
				segment.MinimumSampleTime = _segments[_segments.Count - 1].LastSampleTime + 1;
			}

			segment.MaximumSampleTime = _maxSampleTime;
			
			// A segment clipped to nothing is dropped and does not move the next segment's start.
			if (!segment.IsEmpty) {
				_segments.Add(segment);
			}
		}

		//
		/// <summary>
		/// The time of first sample in this stream.
		/// </summary>
		//
		public long FirstSampleTime { 
			get  {
				if (_segments.Count == 0) {
					return _minSampleTime;
				} else {
					return _segments[0].FirstSampleTime;
				}
			}
		}
		
		//
		/// <summary>
		/// The time of last sample in this stream.
		/// </summary>
		//
		public long LastSampleTime { 
			get  {
				if (_segments.Count == 0) {
					return _maxSampleTime;
				} else {
					return _segments[_segments.Count - 1].LastSampleTime;
				}
			}
		}
		
		//
		/// <summary>
		/// Indicates whether this ArchiveStreamInfo object is actually empty.
		/// </summary>
		/// <value><c>true</c>, if it is empty; <c>false</c>, otherwise.</value>
		//
		public bool IsEmpty {
			get {
				// With no segments, the stream is empty even though the first and last times fall
				// back to the stream bounds.
				return ((_segments.Count == 0) || (FirstSampleTime > LastSampleTime));
			}
		}

		// return segment information
		public ArchiveStreamSegmentInfo[] Segments { 
			get {
				// Returns a copy, so callers cannot change the internal list.
				return _segments.ToArray();
			}
		}
	}
	
}
