using System;
using System.Collections.Generic;
using System.IO;


namespace Zenvito.Archiving.Storage {
	#region FileInfo

	//
	/// <summary>
	/// A file (actually an entry) in archiving subsystem 
	/// </summary>
	//	
	internal class FileInfo {
		private int fileID;
		private string path;
		private long size;
		private DateTime dateAdded;
		private long minSampleTime;
		private long maxSampleTime;

		//
		/// <summary>
		/// FileStreams in this FileInfo.
		/// </summary>
		//
		private List<FileStreamInfo> fileStreams;
		
		
		public FileInfo(int fileID, string path) {
			this.fileID = fileID;
			this.path = path;
		}

		//
		/// <summary>
		/// File's FileID (read-only).
		/// </summary>
		//
		public int FileID {
			get {
				return fileID;
			}
		}

		//
		/// <summary>
		/// File's Path.
		/// </summary>
		//
		public string Path {
			get {
				return path;
			}
			set {
				path = value;
			}
		}

		//
		/// <summary>
		/// File's Size.
		/// </summary>
		//
		public long Size {
			get {
				return size;
			}
			set {
				size = value;
			}
		}

		//
		/// <summary>
		/// Date stamp: when this file was added.
		/// </summary>
		//
		public DateTime DateAdded {
			get {
				return dateAdded;
			}
			set {
				dateAdded = value;
			}
		}

		//
		/// <summary>
		/// The time of the first sample in the file (file statistics).
		/// </summary>
		//
		public long MinSampleTime {
			get {
				return minSampleTime;
			}
			set {
				minSampleTime = value;
			}
		}

		//
		/// <summary>
		/// The time of the last sample in the file (file statistics).
		/// </summary>
		//
		public long MaxSampleTime {
			get {
				return maxSampleTime;
			}
			set {
				maxSampleTime = value;
			}
		}
		
		//
		/// <summary>
		/// The stream entries defined in this file (file statistics).
		/// </summary>
		//
		public FileStreamInfo[] FileStreams {
			get {
				// Never null: an empty array is returned before any stream has been added, and a
				// copy afterwards.
				return fileStreams == null ? new FileStreamInfo[0] : fileStreams.ToArray();
			}
		}
		
		//
		/// <summary>
		/// Finds the file stream entry for the specified StreamID.
		/// </summary>
		/// <param name="streamID">StreamID to search for.</param>
		/// <returns>The file stream entry found, in case of success; otherwise <c>null</c>.</returns>
		//
		public FileStreamInfo FindFileStreamByStreamID (int streamID) {
			// Returns the first entry with the given StreamID. Duplicates are not prevented by
			// AddFileStream.
			foreach (FileStreamInfo fi in this.FileStreams) {
				if (fi.StreamID == streamID) {
					return fi;
				}
			}

			return null;
		}

		//
		/// <summary>
		/// Adds a file stream entry to this file.
		/// </summary>
		/// <param name="fsinfo">File stream entry to add.</param>
		//
		public void AddFileStream(FileStreamInfo fsinfo) {
			// Entries must belong to this file. A mismatched FileID throws before the list is
			// created or changed.
			if (fsinfo.FileID != this.fileID) {
				throw new ArgumentException(null, "fsinfo.FileID");
			}
		
			if (fileStreams == null) {
				fileStreams = new List<FileStreamInfo>();
			}
			
			fileStreams.Add(fsinfo);
		}
	}
	#endregion
	
	#region FileStreamInfo
	
	//
	/// <summary>
	/// A stream in a file (actually an entry) in archiving subsystem.
	/// </summary>
	//
	internal class FileStreamInfo {
		private int streamID;
		private int fileID;
		private int streamIndex;
		private long firstSampleTime;
		private long lastSampleTime;
		private int retentionPeriod;
		
		
		public FileStreamInfo(int streamID, int fileID, int streamIndex) {
			this.streamID = streamID;
			this.fileID = fileID;
			this.streamIndex = streamIndex;
			
			// Default retention period used until a caller sets one.
			retentionPeriod = 9999;
		}

		//
		/// <summary>
		/// StreamID of this stream. (read-only)
		/// </summary>
		//
		public int StreamID {
			get {
				return streamID;
			}
		}

		//
		/// <summary>
		/// FileID of file where this stream is. (read-only)
		/// </summary>
		//
		public int FileID {
			get {
				return fileID;
			}
		}

		//
		/// <summary>
		/// Stream index in entry's file (may vary beetween files).
		/// </summary>
		//
		public int StreamIndex {
			get {
				return streamIndex;
			}
			set {
				streamIndex = value;
			}
		}

		//
		/// <summary>
		/// Retention period.
		/// </summary>
		//
		public int RetentionPeriod {
			get {
				return retentionPeriod;
			}
			set {
				retentionPeriod = value;
			}
		}

		//
		/// <summary>
		/// The time of the first sample in this stream (statistics).
		/// </summary>
		//
		public long FirstSampleTime {
			get {
				return firstSampleTime;
			}
			set {
				firstSampleTime = value;
			}
		}

		//
		/// <summary>
		/// The time of the last sample in this stream (statistics).
		/// </summary>
		//
		public long LastSampleTime {
			get {
				return lastSampleTime;
			}
			set {
				lastSampleTime = value;
			}
		}
	}
	#endregion	
}
