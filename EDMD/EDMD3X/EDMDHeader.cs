/*
 * Holds the header of an EDMD file: creator details, global unit ids and an optional list of user
 * properties. The constructor may seed that list with the schema version and a single history
 * record. GetHistory, GetLatestHistoryRecord and GetEDMDFileType read values back out of the same
 * list by name. EDMDHeader5 adds no members and only carries its own type attribute for
 * serialization.
 */
using System;
using cwOPTDEF;

namespace EDMD3X
{
    /// <summary>
    /// XmlInclude lets the XML serializer accept an EDMDHeader5 wherever an EDMDHeader is declared,
    /// which matters because EDMDDataSet's default constructor creates one.
    /// </summary>
    [System.Xml.Serialization.XmlInclude(typeof(EDMDHeader5))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true,IncludeInSchema=false)]
    public class EDMDHeader : EDMDBase
    {
        public enum EDMDFFileType
        {
            /// <summary>
            /// StringValue gives the text stored in the IDX_FILE_TYPE property, and GetEDMDFileType
            /// compares the property's value against these strings.
            /// </summary>
            [StringValue("BASELINE")]
            Baseline,
            [StringValue("INCREMENTAL_DATA")]
            Incremental,
            [StringValue("CUSTOMIZED_LAYER")]
            Customized,
            [StringValue("")]
            NotSpecified
        }

        //Values
        public string Description;
        public string CreatorName;
        public string CreatorCompany;
        public string CreatorSystem;
        public string PostProcessor;
        public string PostProcessorVersion;
        public string Creator;
        //Global Units
        public string GlobalUnitLength;
        public string GlobalUnitAngle;
        //EDMD3.1		
        [EDMDElement("UserProperty","foundation")]
        public EDMDUserProperty[] UserProperty;


        //Constructor
        public EDMDHeader()
        {
        }

        /// <summary>
        /// The last array element is taken as the latest, so records are expected in append order.
        /// No history or no records gives null.
        /// </summary>
        public EDMDHistoryRecord GetLatestHistoryRecord()
        {
            EDMDHistory edmdHistory = this.GetHistory();
            if(edmdHistory!=null)
            {
                if(edmdHistory.HistoryRecords!=null)
                {
                    return edmdHistory.HistoryRecords[edmdHistory.HistoryRecords.Length-1];
                }
            }
            return null;
        }

        public EDMDHistory GetHistory()
        {
            // The history is kept in the user property list as an any-typed property named
            // IDX_HISTORY, not in a field of its own.
            EDMDUserAnyProperty edmdUserAnyDataProperty = this.GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            if(edmdUserAnyDataProperty!=null)
            {				
                return edmdUserAnyDataProperty.GetValueAsEDMDHistory();
            }
            return null;
        }


        /// <summary>
        /// Constructors
        /// </summary>
        /// <param name="desc"></param>
        /// <param name="creatorName"></param>
        /// <param name="creatorCompany"></param>
        /// <param name="creatorSystem"></param>
        /// <param name="postProcessor"></param>
        /// <param name="postProcessorVer"></param>
        /// <param name="creator"></param>
        /// <param name="schemaVersion"></param>
        public EDMDHeader(string desc, string creatorName, string creatorCompany, string creatorSystem, string postProcessor,string postProcessorVer, string creator,
            Namespaces.EDMDSchemaVersion schemaVersion)
        {
            Description = desc;
            Creator = creator;
            CreatorCompany = creatorCompany;
            CreatorName = creatorName;
            CreatorSystem = creatorSystem;
            PostProcessor = postProcessor;
            PostProcessorVersion = postProcessorVer;
            // The two default properties are added only when the UseNewIDX3Project option is off
            // and the schema is not IDX32; otherwise UserProperty stays null.
            if ((!clsOptions.Instance.UseNewIDX3Project) && (schemaVersion != Namespaces.EDMDSchemaVersion.IDX32))
            {
                UserProperty = new EDMDUserProperty[2];
                UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("COMMON", "IDX_VERSION"), schemaVersion.GetStringValue());
                // The single history record is number 1 and is stamped with the local time,
                // formatted as weekday, month, day, 24-hour time and year.
                UserProperty[1] = new EDMDUserAnyProperty(false, false, new EDMDName("COMMON", "IDX_HISTORY"), new EDMDHistory(
                    new EDMDHistoryRecord[] { new EDMDHistoryRecord(1, creator, DateTime.Now.ToString("ddd MMM dd HH:mm:ss yyyy"), creatorSystem, postProcessorVer, "") }));
            }
        }

        public EDMDFFileType GetEDMDFileType()
        {
            EDMDUserProperty prop = this.GetPropertyByName("IDX_FILE_TYPE", this.UserProperty);
            if (prop != null)
            {
                // The comparison is exact and case-sensitive. A missing property, or any other
                // value including an empty one, gives NotSpecified.
                if (prop.GetValue() == EDMDFFileType.Baseline.GetStringValue())
                {
                    return EDMDFFileType.Baseline;
                }
                if (prop.GetValue() == EDMDFFileType.Incremental.GetStringValue())
                {
                    return EDMDFFileType.Incremental;
                }
                if (prop.GetValue() == EDMDFFileType.Customized.GetStringValue())
                {
                    return EDMDFFileType.Customized;
                }
            }
            return EDMDFFileType.NotSpecified;
        }
    }

    [EDMDType("foundation", "EDMDHeader")]
    public class EDMDHeader5 : EDMDHeader
    {
        public EDMDHeader5()
        {
        }
    }
}
