using System;
using System.Linq;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Reflection;
using System.Xml.Xsl;

namespace Zenvito.Common.Persistence
{
	/// <summary>
	/// Central reader / upgrader for the local cache file.
	/// 
	/// This file takes care of properly upgrading data between versions, handling the transparent conversion between old versions and the
	/// latest version, and provides a single point of source for updating the persisted data.
	/// </summary>
	internal static class LocalCacheUpgrader
	{
		public static XmlReader Load( string path )
		{
			XmlTextReader reader = new XmlTextReader( new StringReader( LoadXml( File.ReadAllText( path ) ) ) );
			reader.XmlResolver = null;
			return reader;
		}

		public static string LoadXml( string xml )
		{
			string version = GetFileVersion( xml );
			if( version == null )
				return null; // Non-compatible file

			if( version != "1.2.0.0" )
				xml = UpgradeToCurrentVersion( xml, version );

			return xml;
		}

		private static string UpgradeToCurrentVersion( string xml, string version )
		{
			while( version != "1.2.0.0" )
				switch( version )
				{
					case "1.0.0.0":
						xml = MigrateWithTransform( xml, "v_1_0_to_v_1_1.xslt" );
						version = "1.1.0.0";
						break;

					case "1.1.0.0":
						// Quick upgrade if there is no change
						if( xml.Contains( "Dranetia4600" ) )
							xml = xml.Replace( "Dranetia4600", "Dranetia4x00" );

						if( xml.Contains( "1.1.0.0" ) )
							xml = xml.Replace( "1.1.0.0", "1.2.0.0" );

						version = "1.2.0.0";
						break;

					default:
						return xml;
				}

			return xml;
		}

		private static string MigrateWithTransform( string xml, string transform )
		{
			XslCompiledTransform xform = new XslCompiledTransform();
			// The resource name is assembly name, then the Xslt folder, then the file name, for
			// example Zenvito.Common.Persistence.Xslt.v_1_0_to_v_1_1.xslt.
			Stream xsltFile = GetEmbeddedFile( "Zenvito.Common.Persistence", "Xslt." + transform );

			using( XmlReader xsltReader = XmlReader.Create( xsltFile ) )
				xform.Load( xsltReader );

			using( XmlReader xmlIn = XmlReader.Create( new StringReader( xml ) ) )
			{
				StringWriter xmlOut = new StringWriter();
				using( XmlWriter xmlWriter = XmlWriter.Create( xmlOut ) )
				{
					xform.Transform( xmlIn, xmlWriter );
					return xmlOut.ToString();
				}
			}
		}

		private static Stream GetEmbeddedFile( string assemblyName, string fileName )
		{
			try
			{
				Assembly a = Assembly.Load( assemblyName );
				Stream fileStream = a.GetManifestResourceStream( assemblyName + "." + fileName );
				if( fileStream == null )
					throw new Exception( string.Format( "Could not locate embedded resource '{0}' in assembly '{1}'", fileName, assemblyName ) );
				return fileStream;
			}
			catch( Exception ex )
			{
				throw new Exception( string.Format( "{0}: {1}", assemblyName, ex.Message ) );
			}
		}

		private static string GetFileVersion( string xml )
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml( xml );

			// Matches the first element named Version at any depth regardless of namespace, and
			// returns its text content.
			XmlNode verNode = doc.SelectSingleNode( "//*[local-name()='Version']" );
			if( verNode == null )
				return null;

			return verNode.InnerText;
		}
	}
}
