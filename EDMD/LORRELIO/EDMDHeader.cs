/*
 * Serializable EDMD header that holds creator and post-processor details, global unit references
 * and a user-property array, with readers for the IDX_HISTORY and IDX_FILE_TYPE properties. The
 * full constructor may fill the property array with a version property and a history containing a
 * single record. EDMDHeader5 is the subclass registered through XmlInclude and used as the
 * dataset's default header.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;
using cwUDTDEF;

namespace LORRELIO
{
   /// <summary>
   /// XmlInclude lets the serializer accept EDMDHeader5 wherever this base type appears.
   /// </summary>
   [XmlInclude(typeof(EDMDHeader5))]
   [XmlType(AnonymousType = true, IncludeInSchema = false)]
   public class EDMDHeader: EDMDBase
   {
      public string Description;
      public string CreatorName;
      public string CreatorCompany;
      public string CreatorSystem;
      public string PostProcessor;
      public string PostProcessorVersion;
      public string Creator;
      /// <summary>
      /// Holds the id of a unit-length entry in the body, not a unit itself.
      /// </summary>
      public string GlobalUnitLength;
      public string GlobalUnitAngle;

      [EDMDElement("UserProperty", "foundation")]
      public EDMDUserProperty[] UserProperty;

      /// <summary>
      /// Each member maps to the string stored in IDX_FILE_TYPE; the empty string of NotSpecified
      /// is never compared, since that member is only the fallback.
      /// </summary>
      public enum EDMDFFileType
      {
         [StringValue("BASELINE")]
         Baseline,
         [StringValue("INCREMENTAL_DATA")]
         Incremental,
         [StringValue("CUSTOMIZED_LAYER")]
         Customized,
         [StringValue("")]
         NotSpecified,
      };

      #region "Constrcutors"
      public EDMDHeader()
      {
      }
      #endregion

      /// <summary>
      /// The last element of the records array is taken as the latest. Returns null when there is
      /// no history property or no records array.
      /// </summary>
      public EDMDHistoryRecord GetLatestHistoryRecord()
      {
         EDMDHistory oHistory = GetHistory();

         if (oHistory != null)
         {
            if(oHistory.HistoryRecords != null)
            {
               return oHistory.HistoryRecords[oHistory.HistoryRecords.Length -1];
            }
         }
         return null;
      }
      /// <summary>
      /// IDX_HISTORY is stored as an "any" property, so it is looked up with GetAnyPropertyByName
      /// and its value is read as an EDMDHistory.
      /// </summary>
      public EDMDHistory GetHistory()
      {
         EDMDUserAnyProperty oProperty = GetAnyPropertyByName("IDX_HISTORY", this.UserProperty);
         if (oProperty != null)
         {
            return oProperty.GetValueAsEDMDHistory();
         }
         return null;
      }
      public EDMDHeader(string desc, string creatorName, string creatorCompany,  string creatorSystem, string postProcessor, string postProcessorVer, string creator, Namespaces.EDMDSchemaVersion schemaVersion) 
      {
         this.Description = desc;
         this.Creator = creator;
         this.CreatorCompany = creatorCompany;
         this.CreatorName = creatorName;
         this.CreatorSystem = creatorSystem;
         this.PostProcessor = postProcessor;
         this.PostProcessorVersion = postProcessorVer;

         // Properties are added only when the UseNewIDX3Project option is off and the schema is
         // not IDX_3_0. Otherwise UserProperty stays null, and GetHistory and GetEDMDFileType
         // return null and NotSpecified.
         if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project == false)
         {
            if (schemaVersion != Namespaces.EDMDSchemaVersion.IDX_3_0)
            {
               // Two entries are added: IDX_VERSION with the schema version's string value, and
               // IDX_HISTORY with one record numbered 1. That record is stamped with local time in
               // the pattern weekday, month abbreviation, day, 24-hour time, year.
               this.UserProperty = new EDMDUserProperty[2];
   
               // IDX 2.3 style IDX_VERSION
               this.UserProperty[0] = new EDMDUserSimpleProperty10(false, false,
                                                                  new EDMDName("COMMON", "IDX_VERSION"),
                                                                  StringEnum.GetStringValue(schemaVersion));
               // IDX 2.3 style IDX_HISTORY
               this.UserProperty[1] = new EDMDUserAnyProperty(false, false,
                                                               new EDMDName("COMMON", "IDX_HISTORY"),
                                                               new EDMDHistory(new EDMDHistoryRecord[]{new EDMDHistoryRecord(1, 
                                                                                                                        creator,
                                                                                                                        DateTime.Now.ToString("ddd MMM dd HH:mm:ss yyyy"),
                                                                                                                        creatorSystem,
                                                                                                                        postProcessorVer,
                                                                                                                        "")
                                                                                                                      })
                                                              );
            }
         }         
      }

      /// <summary>
      /// Compares the property value exactly, case-sensitively, with the string value of each
      /// member; an unmatched value or a missing property gives NotSpecified.
      /// </summary>
      public EDMDFFileType GetEDMDFileType()
      {
         EDMDUserProperty oProperty = GetPropertyByName("IDX_FILE_TYPE", this.UserProperty);
         if (oProperty != null)
         {
            if (oProperty.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Baseline))
               return EDMDFFileType.Baseline;
            if (oProperty.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Incremental))
               return EDMDFFileType.Incremental;
            if (oProperty.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Customized))
               return EDMDFFileType.Customized;
         }
         return EDMDFFileType.NotSpecified;
      }

   }

   /// <summary>
   /// Serialized under the foundation namespace with the type name EDMDHeader.
   /// </summary>
   [EDMDType("foundation", "EDMDHeader")]
   public class EDMDHeader5 : EDMDHeader
   {
      #region "Constrcutors"
      public EDMDHeader5()
      {      
      }
      #endregion
   }
}
