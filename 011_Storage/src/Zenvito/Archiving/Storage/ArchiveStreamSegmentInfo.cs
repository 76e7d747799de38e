using System;

namespace Zenvito.Archiving.Storage {
	
	/// <summary>
	/// A segment contained by a stream
	/// </summary>
	[Serializable]
	public class ArchiveStreamSegmentInfo {

		// attributes
		private int _fileID;
		private string _filePath;
		private int _fileStreamIndex;
		private long _firstSampleTime;
		private long _lastSampleTime;
		private long _minSampleTime;
		private long _maxSampleTime;
		
		
		// constructors
		private ArchiveStreamSegmentInfo() : base() {				
		}
		
		public ArchiveStreamSegmentInfo(int fileID, string filePath, int fileStreamIndex, long firstSampleTime, long lastSampleTime): this() {
			_fileID = fileID;
			_filePath = filePath;
			_fileStreamIndex = fileStreamIndex;
			// Min and max start equal to first and last. The setters only narrow the visible range
			// through the clamping getters below.
			_minSampleTime = _firstSampleTime = firstSampleTime;
			_maxSampleTime = _lastSampleTime = lastSampleTime;
		}

		// access
		public int FileID { 
			get  {
				return _fileID;
			}
		}
		
		public string FilePath { 
			get  {
				return _filePath;
			}
		}
		
		public int FileStreamIndex { 
			get  {
				return _fileStreamIndex;
			}
		}
		
		//
		/// <summary>
		/// Minimum sample time of this segment
		/// </summary>
		//
		public long MinimumSampleTime { 
			get  {
				return _minSampleTime;
			}
			set {
				_minSampleTime = value;
			}
		}
		
		//
		/// <summary>
		/// Maximum sample time of this segment
		/// </summary>
		//
		
		public long MaximumSampleTime { 
			get  {
				return _maxSampleTime;
			}
			set {
				_maxSampleTime = value;
			}
		}
		
		//
		/// <summary>
		/// Indicates whether this ArchiveStreamSegmentInfo is actually empty.
		/// </summary>
		/// <value><c>true</c>, if it is empty; <c>false</c>, otherwise.</value>
		//
		
		public bool IsEmpty {
			get {
				// Empty when clamping leaves no range. Example: first 100, last 200, min 250 gives
				// 250 > 200.
				return (FirstSampleTime > LastSampleTime);
			}
		}
		
		public long FirstSampleTime {
			get {
				return Math.Max(_firstSampleTime, _minSampleTime);
			}
		}
		
		public long LastSampleTime {
			get {
				return Math.Min(_lastSampleTime, _maxSampleTime);
			}
		}
	}
	
}
