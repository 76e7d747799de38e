/*
 * Holds the export settings saved with the persisted data: video format, target folders, CD and
 * executable flags, and the e-mail and SMTP details used to send exports. Each value sits in a
 * private field marked as a data-contract member, so the serializer reads and writes the fields
 * directly while callers use the matching properties. The public constructor and the deserializer
 * both run OnDeserializingMethod first, so a new object and one read from storage start from the
 * same defaults before any stored values are applied.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Xml.Serialization;

using Zenvito.Client.Sources;
using Zenvito.Common.Password;
using Zenvito.Common.Persistence;
using Zenvito.Common.Utility;
using Zenvito.Common.Utility.Context;

namespace Zenvito.Common.Persistence
{
	[DataContract(Name = "ExportInfo", Namespace = "http://schemas.dallania.com/2007/07/Persistence")]
	public sealed class ExportInfo
	{
		[DataMember(Name = "ExportType", Order = 0, IsRequired = false, EmitDefaultValue = false)]
        private ExportVideoFormat _exportType;

        [DataMember(Name = "ExportPath", Order = 1, IsRequired = false, EmitDefaultValue = false)]
		private string _exportPath;

		/// <summary>
		/// These flags are not reset in OnDeserializingMethod; they start false on both new and
		/// deserialized objects, and because EmitDefaultValue is false, a false flag is not written
		/// out.
		/// </summary>
		[DataMember(Name = "ExportToCD", Order = 2, IsRequired = false, EmitDefaultValue = false)]
		private bool _exportToCD;

		[DataMember(Name = "ExportExe", Order = 3, IsRequired = false, EmitDefaultValue = false)]
		private bool _exportExe;
		
		[DataMember(Name = "AlarmExportPath", Order = 4, IsRequired = false, EmitDefaultValue = false)]
		private string _alarmExportPath;

        [DataMember(Name = "ExportViaEmail", Order = 5, IsRequired = false, EmitDefaultValue = false)]
        private bool _exportViaEmail;

        [DataMember(Name = "EmailTo", Order = 6, IsRequired = false, EmitDefaultValue = false)]
        private string _emailTo;

        [DataMember(Name = "EmailFrom", Order = 7, IsRequired = false, EmitDefaultValue = false)]
        private string _emailFrom;

        [DataMember(Name = "EmailSubject", Order = 8, IsRequired = false, EmitDefaultValue = false)]
        private string _emailSubject;

        [DataMember(Name = "EmailBody", Order = 9, IsRequired = false, EmitDefaultValue = false)]
        private string _emailBody;

        [DataMember(Name = "SmtpServer", Order = 10, IsRequired = false, EmitDefaultValue = false)]
        private string _smtpServer;

        /// <summary>
        /// Zero is the default, and because EmitDefaultValue is false, a port of 0 is left out of
        /// the output entirely.
        /// </summary>
        [DataMember(Name = "SmtpPort", Order = 11, IsRequired = false, EmitDefaultValue = false)]
        private int _smtpPort;

        [DataMember(Name = "SmtpUser", Order = 12, IsRequired = false, EmitDefaultValue = false)]
        private string _smtpUser;

        [DataMember(Name = "SmtpPassword", Order = 13, IsRequired = false, EmitDefaultValue = false)]
        private string _smtpPassword;

        [DataMember(Name = "UsingAdvancedEmail", Order = 14, IsRequired = false, EmitDefaultValue = false)]
        private bool _usingAdvancedEmail;

        /// <summary>
        /// Sharing the reset with the deserializer keeps a single list of defaults; add new
        /// defaults there rather than in field initializers, which deserialization does not run.
        /// </summary>
        public ExportInfo()
        {
            OnDeserializingMethod(new StreamingContext());
        }

        #region Methods

		#region Deserialize
        /// <summary>
        /// Runs before any stored member is read, so every member missing from the data keeps the
        /// value set here: empty strings, port 0, and MP4 as the export format.
        /// </summary>
        [OnDeserializing]
        internal void OnDeserializingMethod(StreamingContext context)
        {
            this._alarmExportPath = string.Empty;
			this._exportPath = string.Empty;
            this._exportType = ExportVideoFormat.MP4;
            this._emailTo = string.Empty;
            this._emailFrom = string.Empty;
            this._emailSubject = string.Empty;
            this._emailBody = string.Empty;
            this._smtpServer = string.Empty;
            this._smtpPort = 0;
            this._smtpUser = string.Empty;
            this._smtpPassword = string.Empty;
		}
		#endregion // Deserialize
        #endregion // Methods

        #region Properties

        public string SmtpPassword
        {
            get { return _smtpPassword; }
            set { _smtpPassword = value; }
        }

        public bool UsingAdvancedEmail
        {
            get { return _usingAdvancedEmail; }
            set { _usingAdvancedEmail = value; }
        }

        public string EmailTo
        {
            get { return _emailTo; }
            set { _emailTo = value; }
        }

        public string EmailFrom
        {
            get { return _emailFrom; }
            set { _emailFrom = value; }
        }

        public string EmailSubject
        {
            get { return _emailSubject; }
            set { _emailSubject = value; }
        }

        public string EmailBody
        {
            get { return _emailBody; }
            set { _emailBody = value; }
        }

        public string SmtpServer
        {
            get { return _smtpServer; }
            set { _smtpServer = value; }
        }

        public int SmtpPort
        {
            get { return _smtpPort; }
            set { _smtpPort = value; }
        }

        public string SmtpUser
        {
            get { return _smtpUser; }
            set { _smtpUser = value; }
        }

        public bool ExportViaEmail
        {
            get { return _exportViaEmail; }
            set { _exportViaEmail = value; }
        }

		public string AlarmExportPath
		{
            // Reading expands environment-variable references against the current process, so a
            // stored value such as %TEMP%\Alarms comes back as the full temp path; the field keeps
            // the unexpanded text, and that text is what gets serialized.
            get { return Environment.ExpandEnvironmentVariables(_alarmExportPath); }
            // A null assignment is stored as an empty string, which keeps
            // ExpandEnvironmentVariables in the getter from receiving null, since it throws on a
            // null argument.
            set { _alarmExportPath = value ?? string.Empty; }
		}

        public ExportVideoFormat ExportType
        {
            get { return _exportType; }
            set { _exportType = value; }
        }

		public string ExportPath
		{
            // Uses the same expand-on-read and null-to-empty-on-write rules as AlarmExportPath.
            get { return Environment.ExpandEnvironmentVariables(_exportPath); }
            set { _exportPath = value ?? string.Empty; }
		}

		public bool ExportToCD
		{
			get { return _exportToCD; }
            set { _exportToCD = value; }
		}

		public bool ExportExe
		{
			get { return _exportExe; }
            set { _exportExe = value; }
		}
        #endregion // Properties
	}
}
