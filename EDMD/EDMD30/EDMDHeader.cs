/*
 * Gives the data-set header its file-type enum, a constructor that fills the creator fields, and
 * readers for two user properties. Outside v300 the constructor seeds IDX_VERSION with the schema
 * version string and IDX_HISTORY with one history record. GetHistory and GetLatestHistoryRecord
 * read that history back, and GetEDMDFileType maps the IDX_FILE_TYPE value onto the enum.
 * EDMDHeader5 adds nothing and is made known to the XML serializer through XmlInclude.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
 


namespace EDMD30
{
    [XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    [XmlIncludeAttribute(typeof(EDMDHeader5))]
    public partial class EDMDHeader : EDMDBase
    {
        /// <summary>
        /// The StringValue texts are what GetEDMDFileType compares against. NotSpecified maps to
        /// the empty string and is also the fallback.
        /// </summary>
        public enum EDMDFFileType {

            [StringValue("BASELINE")]
            Baseline = 0,

            [StringValue("INCREMENTAL_DATA")]
            Incremental = 1,

            [StringValue("CUSTOMIZED_LAYER")]
            Customized = 2,

            [StringValue("")]
            NotSpecified = 3

        }


        public EDMDHeader()
        {

        }

        /// <summary>
        /// Treats the last record of the history array as the latest. Returns null when there is no
        /// IDX_HISTORY property or the history has no record array.
        /// </summary>
        public EDMDHistoryRecord GetLatestHistoryRecord()
        {
            EDMDHistory history = GetHistory();
            
            if (history != null)
            {
                if (history.HistoryRecords != null)
                {
                    return history.HistoryRecords[history.HistoryRecords.Length - 1];
                }
            }

            return null;
        }

        public EDMDHistory GetHistory()
        {
            EDMDUserAnyProperty Prop = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            if (Prop != null)
            {
                return Prop.GetValueAsEDMDHistory();
            }
            return null;
        }

        public EDMDHeader(string desc, string creatorName, string creatorCompany,
            string creatorSystem, string postProcessor, string postProcessorVer, string creator,
            Namespaces.EDMDSchemaVersion schemaVersion)
        {

            Description = desc;
            Creator = creator;
            CreatorCompany = creatorCompany;
            CreatorName = creatorName;
            CreatorSystem = creatorSystem;
            PostProcessor = postProcessor;
            PostProcessorVersion = postProcessorVer;

            // Under v300 no user properties are assigned here.
            if (schemaVersion != Namespaces.EDMDSchemaVersion.v300)
            {
                UserProperty = new EDMDUserProperty[2];

                UserProperty[0] = new EDMDUserSimpleProperty10(false, false,
                    new EDMDName("MCAD", "IDX_VERSION"), 
                    StringEnum.GetStringValue(schemaVersion) 
                    );

                // The single history record is numbered 1 and stamped with the local time in the
                // pattern "ddd MMM dd HH:mm:ss yyyy": abbreviated day and month names and a
                // 24-hour clock.
                UserProperty[1] = new EDMDUserAnyProperty(false, false,
                    new EDMDName("MCAD", "IDX_HISTORY"),
                    new EDMDHistory( new EDMDHistoryRecord[] { new EDMDHistoryRecord(1, creator, DateTime.Now.ToString("ddd MMM dd HH:mm:ss yyyy"), creatorSystem, postProcessorVer, "") } )
                    );
            }
        }


        /// <summary>
        /// Returns NotSpecified when the property is missing or its value matches none of the three
        /// named texts.
        /// </summary>
        public EDMDHeader.EDMDFFileType GetEDMDFileType()
        {
            EDMDUserProperty Prop = GetPropertyByName("IDX_FILE_TYPE", UserProperty);

            if (Prop != null)
            {
                if (Prop.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Baseline))
                {
                    return EDMDFFileType.Baseline;
                }
                else if (Prop.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Incremental))
                {
                    return EDMDFFileType.Incremental;
                }
                else if (Prop.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Customized))
                {
                    return EDMDFFileType.Customized;
                }
            }

            return EDMDFFileType.NotSpecified;
        }



    }




    public partial class EDMDHeader5 : EDMDHeader
    {


        public EDMDHeader5() : base()
        {

        }
    }

}
