/*
 * Defines the storage exception hierarchy: a base exception that carries an optional archive name,
 * ID and storage location, and two message-only subclasses for invalid and empty data files. The
 * base type serializes its three extra fields under fixed tags. It appends each field that is set
 * to the message on its own line. Subclass instances built from a message alone therefore show
 * only that text, or the default text when the message is null.
 */
using System;
using System.Runtime.Serialization;
using System.Text;

namespace Zenvito.Archiving.Storage
{
	#region ArchiveStorageException
	
	/// <summary>
	/// Summary description for ArchiveStorageException.
	/// </summary>
	[Serializable()]
	public class ArchiveStorageException: System.ApplicationException {

		// message for exceptions without any message passed to constructor
		private static string DefaultMessage {
			// Used whenever a null message reaches the main constructor.
			get {
				return Strings.DefaultArchiveStorageExceptionMessage;
			}
		}
		
		// helper strings used when serializing objects of this type
		public static readonly string ArchiveNameTag = "ArchiveStorageException_archiveName";
		/// <summary>
		/// These key names must match between GetObjectData and the serialization constructor;
		/// changing one stops previously serialized exceptions from being read back.
		/// </summary>
		public static readonly string ArchiveIDTag = "ArchiveStorageException_archiveID";
		public static readonly string ArchiveStorageLocationTag = "ArchiveStorageException_archiveStorageLocation";

		// attributes
		private String archiveName;
		/// <summary>
		/// Guid.Empty means no ID was given, and Message leaves the ID line out.
		/// </summary>
		private Guid archiveID;
		private String archiveStorageLocation;

		// constructors
		public ArchiveStorageException(String message, String archiveName, Guid archiveID, String archiveLocation, Exception inner):
			base(message != null ? message : DefaultMessage, inner) {

			this.archiveName = archiveName;
			this.archiveID = archiveID;
			this.archiveStorageLocation = archiveLocation;
		}
		
		// default constructor
		public ArchiveStorageException(): this(null, null, Guid.Empty, null, null) {
		}
		
		public ArchiveStorageException (String message) : this(message, null, Guid.Empty, null, null) {
		}

		public ArchiveStorageException (String message, Exception inner): this(message != null ? message : DefaultMessage, null, Guid.Empty, null, inner) {
		}

		public ArchiveStorageException (String message, String archiveName, Guid archiveID, String archiveLocation):
			this(message, archiveName, archiveID, archiveLocation, null) {
		}

		/// <summary>
		/// Reads back the three values written by GetObjectData; the archive ID is retrieved as a
		/// Guid.
		/// </summary>
		public ArchiveStorageException (SerializationInfo info, StreamingContext context) :
			base(info, context) {
			
			this.archiveName = info.GetString(ArchiveNameTag);
			this.archiveID = (Guid) info.GetValue(ArchiveIDTag, typeof(Guid));
			this.archiveStorageLocation = info.GetString(ArchiveStorageLocationTag);
		}

		// access
		public String ArchiveName {
			get {
				return archiveName;
			}
		}
		
		public Guid ArchiveID {
			get {
				return archiveID;
			}
		}
		
		public String ArchiveStorageLocation {
			get {
				return archiveStorageLocation;
			}
		}
		
		public override void GetObjectData (SerializationInfo info, StreamingContext context) {
			// The base data is written first, then the archive fields under their tags.
			base.GetObjectData (info, context);
			info.AddValue(ArchiveNameTag, archiveName);
			info.AddValue(ArchiveIDTag, archiveID, typeof(Guid));
			info.AddValue(ArchiveStorageLocationTag, archiveStorageLocation);
		}
		
		public override String Message {
			get {
				// Example: with name "A", an empty ID and location "L", the result is the base
				// message, a newline, the formatted name label, a newline and the formatted
				// location label. The ID line is skipped.
				StringBuilder sb = new StringBuilder(base.Message);
				if (archiveName != null && archiveName != String.Empty) {
					sb.Append(Environment.NewLine);
					sb.AppendFormat(Strings.ArchiveNameLabel, archiveName);
				}
				if (archiveID != Guid.Empty) {
					sb.Append(Environment.NewLine);
					sb.AppendFormat(Strings.ArchiveIDLabel, archiveID.ToString("D"));

				}
				if (archiveStorageLocation != null && archiveStorageLocation != String.Empty) {
					sb.Append(Environment.NewLine);
					sb.AppendFormat(Strings.ArchiveStorageLocationLabel, archiveStorageLocation);
				}

				return sb.ToString();
			}
		}
	}
	#endregion
	
	/// <summary>
	/// Summary description for InvalidDataFileArchiveStorageException.
	/// </summary>
	[Serializable()]
    public class InvalidDataFileArchiveStorageException : ArchiveStorageException{

        // constructors
        public InvalidDataFileArchiveStorageException (String message, Exception inner): base(message, inner) {
        }
        
        // default constructor
        public InvalidDataFileArchiveStorageException(): this(null) {
        }
        /// <summary>
        /// Leaves the archive name, ID and location unset, so Message returns only the given text
        /// or the default.
        /// </summary>
        public InvalidDataFileArchiveStorageException (String message) : base(message) {
        }
    }

	/// <summary>
	/// Summary description for EmtpyDataFileArchiveStorageException.
	/// </summary>
	[Serializable()]
    public class EmtpyDataFileArchiveStorageException : ArchiveStorageException{

        // constructors
        public EmtpyDataFileArchiveStorageException (String message, Exception inner): base(message, inner) {
        }
        
        // default constructor
        public EmtpyDataFileArchiveStorageException(): this(null) {
        }
        /// <summary>
        /// Leaves the archive fields unset, like the invalid-file exception.
        /// </summary>
        public EmtpyDataFileArchiveStorageException (String message) : base(message) {
        }
    }
}
