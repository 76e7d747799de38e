/*
 * Pairs a tag string with a text value as a data-contract record; the field _title is serialized
 * and exposed as StrValue. ToString returns that value, so a bound list shows the text rather than
 * the type name.
 */
using System.Xml.Serialization;
using System.Runtime.Serialization;

using Zenvito.Client.Sources;
using Zenvito.Common.Utility;
using Zenvito.Common.Utility.Context;

namespace Zenvito.Common.Persistence
{
	[DataContract(Name = "SavedCustomFields", Namespace = "http://schemas.dallania.com/2007/07/Persistence")]
	public sealed class SavedCustomFields
	{
        [DataMember(Name = "GuidTag", Order = 0, IsRequired = false, EmitDefaultValue = false)]
        private string _guidTag;

        [DataMember(Name = "StrValue", Order = 1, IsRequired = false, EmitDefaultValue = false)]
        private string _title;

        /// <summary>
        /// No parameterless constructor is needed, because data-contract deserialization calls no
        /// constructor and fills the fields straight from the stored data.
        /// </summary>
        public SavedCustomFields(string guid, string title)
        {
            this.GuidTag = guid;
            this.StrValue = title;
        }

		public override string ToString()
		{
            return StrValue;
		}


        #region Properties
        public string GuidTag
        {
            get { return _guidTag; }
            set { _guidTag = value; }
        }

        public string StrValue
        {
            get { return _title; }
            set { _title = value; }
        }
        #endregion // Properties
	}
}
