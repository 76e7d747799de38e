namespace TelviRex.Services.DeviceRegistry {
    using System.Xml.Serialization;

    /// <summary>The SOAP header that identifies the caller to the system manager.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1", IsNullable=false)]
    public partial class evHeader : System.Web.Services.Protocols.SoapHeader {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string UCN;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int userID;
    }

    /// <summary>Which devices to list: flags, the state and the device types asked for.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class UpnpDvcQuery {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int queryFlags;

        [XmlIgnore()]
        public bool queryFlagsSpecified;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string stateDeltaSeqNum;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public UpnpStates upnpStates;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DvcTypeQueryStrs dvcTypeQueryStrs;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class UpnpStates {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int upnpState;

        [XmlIgnore()]
        public bool upnpStateSpecified;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class DvcTypeQueryStrs {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DvcTypeItem item;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class DvcTypeItem {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string str;
    }

    /// <summary>Names a page of a query's results: the query and where the page starts.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class PageReq {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string queryId;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string next;
    }

    /// <summary>A page of devices, and the request of the next page (none after the last).</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class Page {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public PageReq pageResp;

        [XmlElement("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Item[] item;
    }

    /// <summary>A device: its UDN, its state and its attributes.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class Item {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string udn;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string state;

        [XmlArray(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [XmlArrayItem("item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
        public AttrItem[] attrs;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:DeviceRegistry:1")]
    public partial class AttrItem {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string name;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string value;
    }
}
