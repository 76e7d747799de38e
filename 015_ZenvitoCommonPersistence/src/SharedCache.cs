/*
 * Manages a small XML settings file in the application-data folder that records a shared cache
 * path and whether sharing is on. _doc mirrors the file on disk and _tempDoc holds pending edits:
 * Create rebuilds _tempDoc, Save writes it and copies it into _doc, and Cancel copies _doc back
 * over it. LoadSharedSettings decrypts the shared file named in _doc and overwrites the local
 * cache file with the result.
 */
using System;
using System.Linq;
using System.Xml;
using System.IO;
using System.Security.Cryptography;

namespace Zenvito.Common.Persistence
{
	public class SharedCache
	{
		private const string CACHE_PW = "CACHE_PASSWORD_PLACEHOLDER";
		private const string SHARED_SETTINGS = "SharedSettings";
		private const string PATH = "Path";
		private const string ENABLED = "Enabled";

		private static readonly string _sharedSettings = Path.Combine( Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.ApplicationData ), "Dranetia" ), "ControlPointCacheShare.xml" );
		private XmlDocument _doc = new XmlDocument();
		private XmlDocument _tempDoc = new XmlDocument();

		/// <summary>
		/// If the file is missing or fails to load, both documents stay empty, so IsValid is false
		/// and the getters return their defaults.
		/// </summary>
		internal SharedCache()
		{
			if( System.IO.File.Exists( _sharedSettings ) )
				try
				{
					_doc.XmlResolver = null;
					_doc.Load( _sharedSettings );
					_tempDoc = _doc.Clone() as XmlDocument;
				}
				catch( Exception )
				{
				}
		}
		#region Properties
		public bool HasUnsavedChanges
		{
			get
			{
				// Returns true when the pending Path or Enabled text differs from the saved one,
				// or when the child node counts differ. For example, with no settings file, Create
				// gives _tempDoc two child nodes against zero in _doc, so the result is true.
				bool isUninitialized = true;

                if ( _doc.HasChildNodes && _tempDoc.HasChildNodes )
                {
                    isUninitialized = ( isUninitialized && ( _doc[ SHARED_SETTINGS ][ PATH ].InnerText == _tempDoc[ SHARED_SETTINGS ][ PATH ].InnerText ) );
                    isUninitialized = ( isUninitialized && ( _doc[ SHARED_SETTINGS ][ ENABLED ].InnerText == _tempDoc[ SHARED_SETTINGS ][ ENABLED ].InnerText ) );
                }

                isUninitialized = ( isUninitialized && _doc.ChildNodes.Count == _tempDoc.ChildNodes.Count );

				return !isUninitialized;
			}
		}
		public bool IsEnabled
		{
			get
			{
				bool isEnabled = false;
				if( IsValid )
					isEnabled = _doc[ SHARED_SETTINGS ][ ENABLED ].InnerText == bool.TrueString;
				return isEnabled;
			}
		}

		public string SharedCachePath
		{
			get
			{
				string sharedCachePath = string.Empty;
				if( IsValid )
					sharedCachePath = _doc[ SHARED_SETTINGS ][ PATH ].InnerText;
				return sharedCachePath;
			}
		}

		private bool IsValid
		{
			get
			{
				bool isValid = true;
				isValid = isValid && System.IO.File.Exists( _sharedSettings );
				isValid = isValid && _doc.HasChildNodes;

				return isValid;
			}
		}
		#endregion // Properties
		#region Methods
		#region Public Methods

		public bool Create( string sharedFilePath, bool enabled )
		{
			bool success = true;

			try
			{
				CreateXml( sharedFilePath, enabled );
			}
			catch( Exception )
			{
				success = false;
			}

			return success;
		}

		public void Save()
		    {
			if( _tempDoc.HasChildNodes )
			{
				_tempDoc.Save( _sharedSettings );
				// Cloning keeps later edits to _tempDoc from changing the saved copy.
				_doc = _tempDoc.Clone() as XmlDocument;
			}
		    }

		public void Cancel()
		    {
			_tempDoc = _doc.Clone() as XmlDocument;
		    }
		#endregion // Public Methods

		#region Internal Methods
		internal bool LoadSharedSettings()
		{
			bool success = false;

			if( IsValid )
			{
				// Reads the path from the saved document, not the pending one, so a Create that
				// has not been saved does not change which file is loaded.
				string sharedFileName = _doc[ SHARED_SETTINGS ][ PATH ].InnerText;

				if( !string.IsNullOrEmpty( sharedFileName ) )
				{
					try
					{
						string fileContents = File.ReadAllText( sharedFileName );
						string decryptedContents = Dranetia.DSReports.Crypto.Decrypt( fileContents, CACHE_PW );
						File.WriteAllText( LocalCache.FileName, decryptedContents );
						success = true;
					}
					catch( Exception )
					{
					}
				}
			}

			return success;
		}
		#endregion // Internal Methods

		private void CreateXml( string path, bool enabled )
		{
			// Replaces any pending edits with a new document holding a SharedSettings element with
			// Path and Enabled children, with Enabled written as True or False.
			_tempDoc = new XmlDocument();

			XmlDeclaration xdecl = _tempDoc.CreateXmlDeclaration( "1.0", null, null );
			_tempDoc.AppendChild( xdecl );

			XmlElement sharedCacheElem = _tempDoc.CreateElement( SHARED_SETTINGS );
			_tempDoc.AppendChild( sharedCacheElem );

			XmlElement sharedPathElem = _tempDoc.CreateElement( PATH );
			sharedPathElem.InnerText = path;

			XmlElement enabledElem = _tempDoc.CreateElement( ENABLED );
			enabledElem.InnerText = enabled ? bool.TrueString : bool.FalseString;

			sharedCacheElem.AppendChild( sharedPathElem );
			sharedCacheElem.AppendChild( enabledElem );
		}
		#endregion // Methods
	}
}
