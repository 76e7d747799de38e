/*
 * Wraps one data file of an archive's storage. It holds the base directory, the relative path and
 * the per-stream settings given by the caller. Once Analyze has run, it also holds the file's
 * size, sample-time range, sample count and per-stream statistics read through the file info
 * reader. Until then those values keep their zero defaults, and the per-stream time getters fall
 * back to the file-wide values. When the file reports fewer streams than there are settings,
 * Analyze loads it through a COM file provider, matches its video and audio stream names against
 * the settings, and keeps only the matched subset. Dispose deletes the file and its .index
 * companion only when the object is marked temporary.
 */
using System;
using System.Collections.Generic;
using System.IO;
using ZenvitoFileProvider;
using Zenvito.Archiving.Contracts;
using ZenvitoBaseSampleProvider;
using XPAFileInfo;

namespace Zenvito.Archiving.Storage {
	//
	/// <summary>
	/// Encapsulates an Zenvito XPA file that is part of an Archive's storage.
	/// </summary>
	//
	
	public class ArchiveDataFile: IDisposable {
		
		// attributes
		private bool isTempFile;			// is this a temporary file (created for search only) ?
		/// <summary>
		/// Combined with fileRelPath by AbsolutePath; ChangeExtension rewrites only the relative
		/// part and keeps this base.
		/// </summary>
		private string baseDirPath;
		private string fileRelPath;			// path relative to base directory
		/// <summary>
		/// This field and the three below are filled only by Analyze from the file info reader;
		/// they stay zero until then.
		/// </summary>
		private long fileSize;
		private long minSampleTime;
		private long maxSampleTime;
		private uint totalSamples;
		/// <summary>
		/// Indexed by stream position in the getters below. Analyze may replace it with a smaller
		/// array that lists matched video settings first, then audio, in the order the file reports
		/// them.
		/// </summary>
		private StreamSettings[] streamsSettings;
		/// <summary>
		/// Null until Analyze completes without throwing. Its being non-null is what marks the file
		/// as analysed, so later Analyze calls do nothing.
		/// </summary>
		private FileStreamStats[] fileStreamStats;
		
		
		// file stream statistics
		private struct FileStreamStats {
			/// <summary>
			/// One entry per stream as reported by the file info reader, in the reader's stream
			/// order.
			/// </summary>
			public uint sampleCount;
			public long minSampleTime;
			public long maxSampleTime;
		}
		
		// constructors

		public ArchiveDataFile(string baseDirPath, string fileRelPath, StreamSettings[] streamsSettings) {

			// All three arguments are required; the file itself is not touched until Analyze.
			if (baseDirPath == null) {
				throw new ArgumentNullException("baseDirPath");
			}
			if (fileRelPath == null) {
				throw new ArgumentNullException("fileRelPath");
			}
			if (streamsSettings == null) {
				throw new ArgumentNullException("streamInfos");
			}

			this.isTempFile = false;
			this.baseDirPath = baseDirPath;
			this.fileRelPath = fileRelPath;
			this.streamsSettings = streamsSettings;
			
		}
		
		
		/// <summary>
		/// Same as the three-argument constructor, except that the caller sets the temporary flag,
		/// which decides whether Dispose deletes the file.
		/// </summary>
		public ArchiveDataFile (string baseDirPath, string fileRelPath, StreamSettings[] streamsSettings, bool isTempFile) {

			if (baseDirPath == null) {
				throw new ArgumentNullException("baseDirPath");
			}
			if (fileRelPath == null) {
				throw new ArgumentNullException("fileRelPath");
			}
			if (streamsSettings == null) {
				throw new ArgumentNullException("streamInfos");
			}

			this.isTempFile = isTempFile;
			this.baseDirPath = baseDirPath;
			this.fileRelPath = fileRelPath;
			this.streamsSettings = streamsSettings;
			
		}
		
		// properties
		
		#region IsTemporary
		
		public bool IsTemporary {
			get {
				return isTempFile;
			}
			
			// Can be changed after construction, so a file can be marked for deletion by Dispose,
			// or spared from it, at any time before disposal.
			set {
				isTempFile = value;
			}
		}		
		#endregion
		
		#region BaseDirectory
		
		public string BaseDirectory {
			get {
				return baseDirPath;
			}
		}
		
		#endregion
		
		#region RelativePath
		
		public string RelativePath {
			get {
				return fileRelPath;
			}
		}
		#endregion
		
		#region AbsolutePath
		
		public string AbsolutePath {
			get {
				// Recomputed on each read, so it reflects a rename done by ChangeExtension.
				return Path.Combine(baseDirPath, fileRelPath);
			}
		}
		
		#endregion
		
		#region Size
		public long Size {
			get {
				return fileSize;
			}
		}
		#endregion
		
		#region StreamCount
		
		public int StreamCount {
			get {
				return   streamsSettings.Length;
			}
		}
		#endregion
		
		#region MinimumSampleTime
		
		public long MinimumSampleTime {
			get {
				return minSampleTime;
			}
		}
		
		#endregion
		
		#region MaximumSampleTime
		
		public long MaximumSampleTime {
			get {
				return maxSampleTime;
			}
		}
		
		#endregion
		
		#region TotalSamples
		
		public int TotalSamples {
			get {
				// Returns the unsigned count read by Analyze as an int; it is zero before Analyze.
				return (int) totalSamples;
			}
		}
		
		#endregion
		
		// methods
		#region GetStreamType
		public StreamType GetStreamType(int iStream) {
			// An out-of-range index gives Unknown instead of throwing; the type is derived from
			// the settings object by Archive.GetStreamType.
			if (iStream >= 0 && iStream < StreamCount) {
				return Archive.GetStreamType(streamsSettings[iStream]);
			} else {
				return StreamType.Unknown;
			}
		}
		#endregion
		
		#region GetStreamNumber
		public int GetStreamNumber(int iStream) {
			if (iStream >= 0 && iStream < StreamCount) {
				return streamsSettings[iStream].StreamNumber;
			} else {
				// -1 marks an index outside the settings array.
				return -1;
			}
		}
		
		#endregion
		
		#region GetStreamName
		public string GetStreamName(int iStream) {
			if (iStream >= 0 && iStream < StreamCount) {
				return streamsSettings[iStream].Name;
			} else {
				return String.Empty;
			}
		}
		#endregion
		
		#region GetStreamMinimumSampleTime

		public long GetStreamMinimumSampleTime(int iStream) {
			
			// assert analysis
			if (fileStreamStats == null) {
				// Before Analyze, the per-stream value is the file-wide minimum, which is itself
				// still zero at that point.
				return MinimumSampleTime;
			}
			
			// After Analyze, this reads the statistics taken from the file, indexed in the order
			// the file reports its streams.
			return fileStreamStats[iStream].minSampleTime;
			
		}
		#endregion
		
		#region GetStreamMaximumSampleTime
		
		public long GetStreamMaximumSampleTime(int iStream) {
			
			// assert analysis
			if (fileStreamStats == null) {
				return MaximumSampleTime;
			}
			
			return fileStreamStats[iStream].maxSampleTime;
			
		}
		#endregion
		
		#region Analyze
		public void Analyze() {
			
			// Only the first call that completes does any work. fileStreamStats is assigned at the
			// very end, so a call that throws leaves the object unanalysed, and a later call
			// repeats the analysis.
			if (fileStreamStats == null) {
				
				string intXPAFileName = this.AbsolutePath;
				
				FileStreamStats[] streamStats = null;
				
				// get statistics from index file
				try {

					// The using block disposes the info reader once the file-wide figures and the
					// per-stream statistics have been copied out.
					using (CXPAFileInfoClass xpaFileInfo = new CXPAFileInfoClass()) {

						xpaFileInfo.Open(intXPAFileName, false);

						fileSize = xpaFileInfo.FileSize;
						minSampleTime = xpaFileInfo.MinimumSampleTime;
						maxSampleTime = xpaFileInfo.MaximumSampleTime;
						totalSamples = xpaFileInfo.TotalSamples;

						// just in case...
						streamStats = new FileStreamStats[xpaFileInfo.StreamCount];
						// GetStreamInfo fills each struct slot's fields directly through out
						// parameters.
						for (int i = 0; i < streamStats.Length; i++) {
							xpaFileInfo.GetStreamInfo(i, out streamStats[i].sampleCount, out streamStats[i].minSampleTime, out streamStats[i].maxSampleTime);
						}
					}

				} catch (Exception) {
				}
				
				// check file is empty
				if (streamStats == null || streamStats.Length <= 0) {
					// Any failure while reading leaves streamStats null, so a missing or
					// unreadable file is reported here as empty, and the underlying error is not
					// passed on.
					throw NewEmtpyArchiveDataFileException(intXPAFileName);
				}
				
				// check file is valid
				if (minSampleTime <= 0 || maxSampleTime <= 0) {
					// A zero or negative minimum or maximum sample time makes the file invalid.
					// The message uses the path without its extension.
					throw NewInvalidArchiveDataFileException4(Path.ChangeExtension(intXPAFileName, null));
				}
				
				// check file stream types on settings
				if (streamStats != null && streamStats.Length < streamsSettings.Length) {
				
					// Records whether the file was renamed, so the finally block knows to move it
					// back.
					bool fileNameChanged = false;
					
					string intXPAFileNameCopy = intXPAFileName.Trim();
					
					// The provider is only handed a path whose extension ends in .xpa. Any other
					// file is moved to the same name with .xpa for the duration of the load; for
					// example, data/f.tmp becomes data/f.xpa and is moved back afterwards.
					if (!Path.GetExtension(intXPAFileNameCopy).EndsWith(".xpa")) {
						
						// temporarily rename file so as to be able to open it as CZenvitoFileProvider
						intXPAFileNameCopy = Path.ChangeExtension(intXPAFileNameCopy, ".xpa");
						
						try {
							// If this move fails, nothing has been renamed yet, so the error is
							// raised with nothing to restore.
							System.IO.File.Move(intXPAFileName, intXPAFileNameCopy);
							fileNameChanged = true;
						} catch (Exception) {
							throw NewInvalidArchiveDataFileException0(intXPAFileName, intXPAFileName, intXPAFileNameCopy);
						}
					}
					
					List<StreamSettings> newStreamsSettings;
					try {
					// The provider work sits inside the try, so the finally block restores the
					// original file name even when loading or the stream lookup throws.
					CZenvitoFileProvider fileProvider = new CZenvitoFileProviderClass();
					if (fileProvider == null) {
						throw NewInvalidArchiveDataFileException1(intXPAFileName);
					}
					
					// Any return code other than success stops the analysis, and the code is
					// included in the message.
					DSGSReturnCodes ret = fileProvider.LoadFile(intXPAFileNameCopy);
					if (ret != DSGSReturnCodes.DSR_SUCCESS) {
						throw NewInvalidArchiveDataFileException2(intXPAFileName, intXPAFileNameCopy, ret);
					}
					
					newStreamsSettings = new List<StreamSettings>(streamsSettings.Length);
					if (newStreamsSettings == null) {
						throw NewInvalidArchiveDataFileException3(intXPAFileName);
					}
					
					// find video streams
					for (int i = 0; i < fileProvider.NumVideoStreams; i++) {
						
						// For each video stream in the file, the name is read from its sample
						// provider. The first video settings entry with the same name, compared
						// ordinally and case-sensitively, is kept; streams without a matching
						// entry are dropped.
						string videoName = String.Empty;
						
						object obj = null;
						fileProvider.GetSampleProvider(i, StreamTypes.VIDEO_INT_SAMPLE_TYPE, out obj);
						IZenvitoSampleProvider2 sampleProvider = obj as IZenvitoSampleProvider2 ;
						
						videoName = sampleProvider.GetStreamName();
						sampleProvider = null;
						// The sample provider's COM reference is released before the settings
						// search, so none is held across iterations.
						System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);
						obj = null;
						
						foreach(StreamSettings settings in streamsSettings) {
							
							// find it on database settings
							VideoStreamSettings videoSettings = settings as VideoStreamSettings;
							if (videoSettings != null && String.CompareOrdinal(videoSettings.Name, videoName) == 0) {
								// add to list
								newStreamsSettings.Add(settings);
								break;
							}
						}
					}
					
					// find audio streams
					for (int i = 0; i < fileProvider.NumAudioStreams; i++) {
						
						// Audio streams are matched the same way, which places audio settings
						// after all video settings in the new list.
						string audioName = String.Empty;
						
						object obj = null;
						fileProvider.GetSampleProvider(i, StreamTypes.AUDIO_INT_SAMPLE_TYPE, out obj);
						IZenvitoSampleProvider2 sampleProvider = obj as IZenvitoSampleProvider2 ;
						
						audioName = sampleProvider.GetStreamName();
						sampleProvider = null;
						System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);
						obj = null;
						
						foreach(StreamSettings settings in streamsSettings) {
							
							// find it on database settings
							AudioStreamSettings audioSettings = settings as AudioStreamSettings;
							if (audioSettings != null && String.CompareOrdinal(audioSettings.Name, audioName) == 0) {
								// add to list
								newStreamsSettings.Add(settings);
								break;
							}
						}
					}
					// Releases the file provider once both stream lists have been read.
					System.Runtime.InteropServices.Marshal.ReleaseComObject(fileProvider);
					} finally {
					
					// Moves the file back to its original name. An exception thrown here replaces
					// any exception already propagating from the try block.
					if (fileNameChanged) {
						try {
							System.IO.File.Move(intXPAFileNameCopy, intXPAFileName);
						} catch (Exception) {
							throw NewInvalidArchiveDataFileException0(intXPAFileName, intXPAFileNameCopy, intXPAFileName);
						}
					}
					}

					// If no file stream matched a settings entry by both type and name, the file
					// counts as empty.
					if (newStreamsSettings.Count <= 0) {
						throw NewEmtpyArchiveDataFileException(intXPAFileName);
					}

					// update archive data file information and reload it...
					streamsSettings = newStreamsSettings.ToArray();
					
				}
				
				// assert analysis
				this.fileStreamStats = streamStats;
				
			}
			
		}
		
		#endregion
		
		#region ChangeExtension
		/// <summary>
		/// Renames the file on disk first and updates the relative path only after the move
		/// succeeds, so a failed move leaves the object pointing at the old name.
		/// </summary>
		public void ChangeExtension(string newExt) {
		    string fileRelPathNoExt = Path.ChangeExtension(fileRelPath, newExt);
			
			// change file name
			System.IO.File.Move(this.AbsolutePath, Path.Combine(baseDirPath, fileRelPathNoExt));
	        
			// update data file name
			this.fileRelPath = fileRelPathNoExt;
		}		
		#endregion
		
		#region IDisposable implementation
		
		/// <summary>
		/// Only temporary files are deleted, together with the companion named as the full path
		/// plus ".index". Deletion errors are swallowed, so Dispose does not throw for them.
		/// </summary>
		public void Dispose() {
		
			// if temporary file, delete it
			if (isTempFile)	{
				
				string dataFileName = AbsolutePath;
				
				try {
					if (System.IO.File.Exists(dataFileName)) {
						System.IO.File.Delete(dataFileName);
					}
					
					if (System.IO.File.Exists(dataFileName + ".index")) {
						System.IO.File.Delete(dataFileName + ".index");
					}
				} catch (Exception) {
					// cannot delete, who cares...
				}
			}
		}
		#endregion
		
		
		#region NewInvalidArchiveDataFileException
		/// <summary>
		/// Each helper below fills a message template from Strings with file names and wraps the
		/// text in an exception. The caller then throws the returned exception.
		/// </summary>
		private ArchiveStorageException NewInvalidArchiveDataFileException(string fileName) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError;
			msg = String.Format(msg, fileName);
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion

		#region NewInvalidArchiveDataFileException
		/// <summary>
		/// The arguments are the original path, then the source and the target of the failed move,
		/// in that order.
		/// </summary>
		private ArchiveStorageException NewInvalidArchiveDataFileException0(string fileName1, string fileName2, string fileName3) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError0;
			msg = String.Format(msg, fileName1, fileName2, fileName3);
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion
		
		#region NewInvalidArchiveDataFileException
		private ArchiveStorageException NewInvalidArchiveDataFileException1(string fileName1) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError1;
			msg = String.Format(msg, fileName1);
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion
		
		#region NewInvalidArchiveDataFileException
		private ArchiveStorageException NewInvalidArchiveDataFileException2(string fileName1, string fileName2, DSGSReturnCodes error) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError2;
			// The return code is written into the message by its enum name.
			msg = String.Format(msg, fileName1, fileName2, error.ToString());
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion

		#region NewInvalidArchiveDataFileException
		private ArchiveStorageException NewInvalidArchiveDataFileException3(string fileName1) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError3;
			msg = String.Format(msg, fileName1);
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion

		#region NewInvalidArchiveDataFileException
		private ArchiveStorageException NewInvalidArchiveDataFileException4(string fileName1) {

			// try to obtain formatted message
			String msg = Strings.InvalidArchiveDataFileError4;
			msg = String.Format(msg, fileName1);
			
			return new InvalidDataFileArchiveStorageException(msg);
		}
		#endregion

		
		#region NewEmtpyArchiveDataFileException
		/// <summary>
		/// Produces the empty-file exception type, so callers can tell an empty file apart from an
		/// invalid one.
		/// </summary>
		private ArchiveStorageException NewEmtpyArchiveDataFileException(string fileName) {

			// try to obtain formatted message
			String msg = Strings.EmptyArchiveDataFileError;
			msg = String.Format(msg, fileName);
			
			return new EmtpyDataFileArchiveStorageException(msg);
		}
		#endregion

	}

}
