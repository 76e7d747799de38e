using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace TelviRex.Services.StreamConfiguration
{
	/// <summary>The kinds of stream a StreamID names.</summary>
	public enum eStreamType
	{
		Audio,
		Video
	}

	/// <summary>A stream and the settings given for it.</summary>
	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[DesignerCategory("code")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DebuggerStepThrough]
	public class StreamIDSettings
	{
		[XmlElement("stream", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public StreamID stream { get; set; }

		[XmlArray("settings", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		[XmlArrayItem("setting", Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)]
		public Setting[] settings { get; set; }
	}

	/// <summary>The options of each stream asked about.</summary>
	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[DesignerCategory("code")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DebuggerStepThrough]
	public class ConfigurationInfo
	{
		[XmlElement("streamInfo", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public StreamConfigurationInfo[] streamInfo { get; set; }
	}

	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[DesignerCategory("code")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DebuggerStepThrough]
	public class StreamConfigurationInfo
	{
		[XmlElement("stream", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public StreamID stream { get; set; }

		[XmlElement("result", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public QueryResult result { get; set; }
	}

	/// <summary>The values a setting may take: a list of texts, resolutions or decimals, or a range.</summary>
	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[DesignerCategory("code")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DebuggerStepThrough]
	public class SettingOptions
	{
		[XmlElement("name", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string name { get; set; }

		[XmlElement("stringEnumeration", typeof(StringEnumeration), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		[XmlElement("resolutionEnumeration", typeof(ResolutionEnumeration), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		[XmlElement("decimalEnumeration", typeof(DecimalEnumeration), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		[XmlElement("intRange", typeof(IntRange), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public object Item { get; set; }
	}

	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	public class StringEnumeration
	{
		[XmlElement("value", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string[] value { get; set; }
	}

	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	public class ResolutionEnumeration
	{
		[XmlElement("value", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public Resolution[] value { get; set; }
	}

	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	public class DecimalEnumeration
	{
		[XmlElement("value", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public decimal[] value { get; set; }
	}
}
