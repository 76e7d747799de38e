using System;
using System.IO;
using System.Xml;

namespace Zenvito.Common.Persistence
{
	/// <summary>
	/// The client's local settings cache file. Loading it first takes in the shared copy when the
	/// shared cache is enabled, then reads the file upgraded to the current version.
	/// </summary>
	public static class LocalCache
	{
		private static string _fileName = Path.Combine( Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.ApplicationData ), "Dranetia" ), "ControlPointCache.xml" );
		private static SharedCache _sharedCache;

		public static string FileName
		{
			get { return _fileName; }
			set { _fileName = value; }
		}

		public static SharedCache SharedCache
		{
			get
			{
				if( _sharedCache == null )
					_sharedCache = new SharedCache();
				return _sharedCache;
			}
		}

		public static XmlReader Load()
		{
			if( SharedCache.IsEnabled )
				SharedCache.LoadSharedSettings();
			return LocalCacheUpgrader.Load( FileName );
		}
	}
}
