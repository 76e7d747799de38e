/*
 * Holds snapshot-saving preferences as a data contract: a save folder, a default file name, an
 * export type kept as free text, and a KeepOpen flag. The string fields start empty only when the
 * object is created with new; a data-contract deserializer runs no field initializers, so a string
 * missing from the data comes back null.
 */
using System;
using System.Runtime.Serialization;
using System.Xml.Serialization;

using Zenvito.Client.Sources;
using Zenvito.Common.Utility;
using Zenvito.Common.Utility.Context;

namespace Zenvito.Common.Persistence
{
	[DataContract( Name = "Snapshot", Namespace = "http://schemas.dallania.com/2007/07/Persistence" )]
	public sealed class Snapshot
	{
		// Save Path
		[ DataMember( Name = "SavePath", Order = 0, IsRequired = false, EmitDefaultValue = false ) ]
		private string _savePath = string.Empty;

		// Default File Name
		[ DataMember( Name = "DefaultName", Order = 1, IsRequired = false, EmitDefaultValue = false ) ]
		private string _defaultName = string.Empty;

		// Export Type
		[ DataMember( Name = "ExportType", Order = 2, IsRequired = false, EmitDefaultValue = false ) ]
		private string _exportType = string.Empty;

		/// <summary>
		/// False is not written out, since EmitDefaultValue is false, and it reads back as false.
		/// </summary>
		[ DataMember( Name = "KeepOpen", Order = 3, IsRequired = false, EmitDefaultValue = false ) ]
		private bool _keepOpen;

        #region Properties
        public string SavePath
        {
            get { return _savePath; }
            set { _savePath = value; }
        }

        public string DefaultName
        {
            get { return _defaultName; }
            set { _defaultName = value; }
        }

        public string ExportType
        {
            get { return _exportType; }
            set { _exportType = value; }
        }

        public bool KeepOpen
        {
            get { return _keepOpen; }
            set { _keepOpen = value; }

        }
        #endregion // Properties
	}
}
