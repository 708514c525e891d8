/*
 * Wraps the root EDMD document (header, body and process instruction) and converts it to and from
 * the UDT revision model. FromUDT builds a dataset for export and chooses a baseline or a
 * change-set process instruction. ToUDT works out the length units from the header and body, or
 * from the design-summary external source, and then hands conversion to the body. Board
 * identification tries the design-summary source first, then assembly items marked as the board
 * outline, then fallbacks from the body and the items. CopyChangesTo merges this dataset's
 * transactions and their items into another dataset.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;

namespace LORRELIO
{
   /// <summary>
   /// Root type of the document; the default constructor fills Header and Body with their version-5
   /// subclasses, while ProcessInstruction starts out null.
   /// </summary>
   [EDMDRoot("foundation")]
   public class EDMDDataSet : EDMDBase
   {
      public EDMDHeader Header;
      public EDMDDataSetBody Body;
      /// <summary>
      /// Its runtime type decides how the dataset is treated: a send-changes instruction means it
      /// carries changes, and a send-information instruction means it is a baseline.
      /// </summary>
      public EDMDProcessInstruction ProcessInstruction;

      /// <summary>
      /// Kept out of XML; SetAsBaseline and SetChanges read it, so it must be set through
      /// SetVersion or FromUDT before either of them is called.
      /// </summary>
      [XmlIgnore]
      private Namespaces.EDMDSchemaVersion Version;


      public void SetVersion(Namespaces.EDMDSchemaVersion version)
      {
         Version = version;

         // A Body assigned after this call does not receive the version.
         if (this.Body != null)
         {
            this.Body.version = version;
         }
      }
            
      /// <summary>
      /// Builds a board key from the IDX_DESIGN_SUMMARY external source as
      /// "ALG::design|board|assembly", adding "::" and the last-change time when the change history
      /// yields non-zero ticks. It returns null when there is no body or no design file name was
      /// found, even if the board name or assembly id was found.
      /// </summary>
      public EDMDMain.EDMDBoardInfo GetBoardParamsFromAllegro()
      {
         EDMDUserProperty oDesignNameProperty = null;
         EDMDUserProperty oBoardNameProperty = null;
         EDMDUserProperty oAssemblyProperty = null;
         string sBoardName = "";
         DateTime lastChange = DateTime.MinValue;
         // GetChanges fills this with the version of the first history entry, which is read as
         // DateTime ticks; zero means no timestamp suffix.
         long dtLong = 0;
         string sLastChange = "";
         string sArtworkName = "";
         string sType = "";
         string sAssemblyId = "";

         if (this.Body == null)
            return null;

         if(this.Body.ExternalSources()!=null)
         {
            // Every matching source is read, so a later design-summary source overwrites values
            // taken from an earlier one.
            foreach (EDMDExternalSource oExtSource in this.Body.ExternalSources())
            {
               if((oExtSource.Name != "")&&(oExtSource.Name.ToUpper() == "IDX_DESIGN_SUMMARY"))
               {
                  oDesignNameProperty = GetPropertyByName("IDX_DESIGN_FILE", oExtSource.UserProperty);
                  if(oDesignNameProperty!=null)
                  {
                     sBoardName = oDesignNameProperty.GetValue();
                     if(sBoardName!="")
                     {
                        // Replace removes an extension anywhere in the name, and only in the two
                        // casings listed; for example "Main.brd" becomes "Main".
                        sBoardName = sBoardName.Replace(".brd", "");
                        sBoardName = sBoardName.Replace(".BRD", "");
                        sBoardName = sBoardName.Replace(".sldasm", "");
                        sBoardName = sBoardName.Replace(".SLDASM", "");
                     }
                  }
                  oBoardNameProperty = GetPropertyByName("IDX_BOARD_NAME", oExtSource.UserProperty);
                  if (oBoardNameProperty != null)
                  {
                     sArtworkName = oBoardNameProperty.GetValue();
                  }
                  oAssemblyProperty = GetPropertyByName("IDX_ENG_RELEASE_ASSEM_ID", oExtSource.UserProperty);
                  if (oAssemblyProperty != null)
                  {
                     sAssemblyId = oAssemblyProperty.GetValue();
                  }
               }
            }
         }

         if (sBoardName != "")
         {
            // GetChanges writes dtLong only when the instruction is a send-changes one that
            // returns change data; otherwise dtLong stays 0.
            if (GetChanges(ref dtLong) != null)
            {
               if (dtLong != 0)
               {
                  sLastChange = new DateTime(dtLong).ToString();
                  // With design "Main", board "A1" and assembly "X9", the key is
                  // "ALG::Main|A1|X9::" followed by the DateTime built from the ticks, formatted
                  // in the current culture.
                  return new EDMDMain.EDMDBoardInfo("ALG::" + sBoardName + "|" + sArtworkName + "|" + sAssemblyId + "::" + sLastChange);
               }
               else
               {
                  // This branch and the else branch below build the same key without a timestamp.
                  return new EDMDMain.EDMDBoardInfo("ALG::" + sBoardName + "|" + sArtworkName + "|" + sAssemblyId);
               }
            }
            else
            {
               return new EDMDMain.EDMDBoardInfo("ALG::" + sBoardName + "|" + sArtworkName + "|" + sAssemblyId);
            }
         }
         return null;
      }

      /// <summary>
      /// This method copies the entire items from source dataset to dest dataset.
      /// </summary>
      /// <param name="destDataSet">destination dataset</param>
      /// <param name="copyReference">true to copy entire item, false to copy reference (for previously copied items)</param>
      /// <returns>number of copied items</returns>
      public int CopyChangesTo(ref EDMDDataSet destDataSet, bool copyReference)
      {
         int copiedItemsCount = 0; // flag for exit if no changes were transferred
         EDMDTransaction[] changes = null;
         EDMDProcessInstructionSendChanges sendChangesInstruction = null;


         // The destination's instruction is reused only when its exact type is send-changes. Any
         // other instruction type leaves sendChangesInstruction null, so nothing is copied and 0
         // is returned. If there is no instruction, a fresh send-changes instruction with no
         // changes is attached.
         if (destDataSet != null)
         {
            if (destDataSet.ProcessInstruction != null)
            {
               if (destDataSet.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
               {
                  sendChangesInstruction = (EDMDProcessInstructionSendChanges)(destDataSet.ProcessInstruction);
               }
            }
            else
            {
               sendChangesInstruction = new EDMDProcessInstructionSendChanges("MCADSYSTEM", null);
               destDataSet.ProcessInstruction = sendChangesInstruction;
            }
         }
         if (ProcessInstruction != null && sendChangesInstruction != null)
         {
            // The source id is copied only when the destination's id is empty, so merging several
            // sources keeps the first id.
            if (sendChangesInstruction.id == "")
            {
               destDataSet.SetChangeId(ProcessInstruction.id);
            }

            // Exact type comparison, so a subclass of the send-changes instruction is not matched.
            if (ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
            {
               changes = ((EDMDProcessInstructionSendChanges)(ProcessInstruction)).Changes;

               if (changes != null)
               {
                  // Each transaction instance is appended to the destination's Changes array. Then
                  // every change it lists has its item copied into the destination body, and the
                  // result is the sum of the counts that CopyCompleteItemTo returns.
                  foreach (EDMDTransaction transaction in changes)
                  {
                     //copy reference for each
                     EDMD.Common.AddItem<EDMDTransaction>(ref sendChangesInstruction.Changes, transaction, "", false);

                     if (transaction.Change != null)
                     {
                        foreach (EDMDChange change in transaction.Change)
                        {
                           //copy the complete item.
                           copiedItemsCount += Body.CopyCompleteItemTo(change, ref destDataSet.Body, copyReference);
                        }
                     }
                  }
               }
            }
         }

         return copiedItemsCount;
      }

      /// <summary>
      /// Gets the board's project name and last change
      /// </summary>
      /// <returns>Those properties in a BoardParams struct</returns>
      public EDMDMain.EDMDBoardInfo GetBoardParams()
      {
         EDMDItem[] oItems = null;
         EDMDMain.EDMDBoardInfo boardParams = null;
         string sDesign = "";

         // Reads the static EDMDMain.Version, not this instance's field; for any schema other than
         // IDX_3_0, a design-summary key wins whenever one is found.
         if(EDMDMain.Version != Namespaces.EDMDSchemaVersion.IDX_3_0)
         {
            boardParams = GetBoardParamsFromAllegro();
         }

         if(boardParams!=null)
         {
            return boardParams;
         }

         if(this.Body == null)  
            return null;
         // Scans every assembly item. A later outline match replaces an earlier one, and sDesign
         // ends as the identifier number of the last item that has one.
         oItems = GetItemsByType("assembly", this.Body.Items());
         if(oItems != null)
         {
            foreach(EDMDItem item in oItems)
               {
                  if(item.Identifier!=null)
                  {
                     sDesign = item.Identifier.Number;
                  }
                  if(item.ItemInstance!=null && item.Identifier!=null)
                  {
                     if(item.ItemInstance.InstanceName!=null)
                     {
                        if(item.ItemInstance.InstanceName.ObjectName != "")
                        {
                           if((item.ItemInstance.InstanceName.ObjectName.ToUpper() == "BOARDOUTLINE"))
                           {
                              boardParams = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                           }
                        }
                     }
                     if(item.ItemInstance.UserProperty!=null)
                     {
                        foreach(EDMDUserProperty prop in item.ItemInstance.UserProperty)
                        {
                           if (prop.Key.ObjectName != "")
                           {
                              // An item also counts as the outline when a user property key is
                              // BOARDOUTLINE, or a TYPE property has the value BOARDOUTLINE, all
                              // compared upper-cased.
                              if ((prop.Key.ObjectName.ToUpper() == "BOARDOUTLINE" || (prop.Key.ObjectName.ToUpper() == "TYPE" && prop.GetValue().ToUpper() == "BOARDOUTLINE")))
                              {
                                 boardParams = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                              }
                           }
                        }
                     }
                  }
               }
         }
         // Fallback order is the name from GetBoardNameProE, then the last assembly identifier
         // number; if both are empty the result stays null.
         if (boardParams == null)
         {
            string sBoardName = this.Body.GetBoardNameProE();
            if(sBoardName!="")
            {
               boardParams = new EDMDMain.EDMDBoardInfo(sBoardName);
            }
            else
            {
               if(sDesign!= "")
               {
                  boardParams = new EDMDMain.EDMDBoardInfo(sDesign);
               }
            }
         }
         return boardParams;
      }

      /// <summary>
      /// Reads the global length units from the header and body.
      /// </summary>
      /// <param name="globalUnits"></param>
      /// <returns>true if global units defined, false otherwise</returns>
      private bool GetGlobalUnits(ref EDMDBase.UnitsEnum globalUnits)
      {
         string globalUnitLength;

         // Succeeds only when the header names a unit id and the body's UnitLength carries that
         // same id. SetGlobalUnits writes matching ids. On false, globalUnits is left untouched.
         if (Header != null)
         {
            if (String.IsNullOrEmpty(globalUnitLength = Header.GlobalUnitLength))
               return false;

            if (Body != null)
            {
               if (Body.UnitLength != null)
               {
                  if (Body.UnitLength.id == globalUnitLength)
                  {
                     globalUnits = EDMDBase.UnitsFromString(Body.UnitLength.Fundamental);
                     return true;
                  }
               }
            }
         } 
         return false;
      }

      /// <summary>
      /// Writes the same fixed id into the header reference and into the body's unit-length entry
      /// so GetGlobalUnits can pair them; the unit itself is stored as its fundamental string.
      /// </summary>
      public void SetGlobalUnits(EDMDBase.UnitsEnum units)
      {
         if (Header != null)
         {
            Header.GlobalUnitLength = "ITEM_UNIT_LENGTH";
         }
         if (Body != null)
         {
            Body.UnitLength = new EDMDUnitLength("ITEM_UNIT_LENGTH", "", EDMDBase.UnitsToFundamentalString(units));
         }
      }

      private EDMDBase.UnitsEnum GetUnits()
      {
         EDMDUserProperty oProperty = null;
         EDMDBase.UnitsEnum globalUnits = UnitsEnum.Metric;

         // Order of priority: the global units, then the first external source whose
         // IDX_DESIGN_UNITS value is one of the three known strings, and otherwise Metric. An
         // unrecognised value falls through to the next source.
         if( GetGlobalUnits( ref globalUnits ) )
            return globalUnits;

         if (this.Body != null && this.Body.ExternalSources() != null)
         {
            foreach (EDMDExternalSource oExtSource in this.Body.ExternalSources())
            {
               oProperty = oExtSource.GetPropertyByName("IDX_DESIGN_UNITS", oExtSource.UserProperty);
               if (oProperty != null)
               {
                  switch (oProperty.GetValue())
                  {
                  case "IDX_DESIGN_SUMMARY_UNITS_MM":
                     return UnitsEnum.Metric;
                  case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                     return UnitsEnum.Inches;
                  case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                     return UnitsEnum.Mils;
                  }
               }
            }
         }
         return UnitsEnum.Metric;
      }

      /// <summary>
      /// Same lookup as GetUnits, mapped to the IDF unit enum and without the global-units check;
      /// defaults to Metric.
      /// </summary>
      private clsECADRevisions.IDFUnits GetIDFUnits()
      {
         EDMDUserProperty oProperty = null;
         if (this.Body != null && this.Body.ExternalSources() != null)
         {
            foreach (EDMDExternalSource oExtSource in this.Body.ExternalSources())
            {
               oProperty = oExtSource.GetPropertyByName("IDX_DESIGN_UNITS", oExtSource.UserProperty);
               if (oProperty != null)
               {
                  switch (oProperty.GetValue())
                  {
                  case "IDX_DESIGN_SUMMARY_UNITS_MM":
                     return clsECADRevisions.IDFUnits.Metric;
                  case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                     return clsECADRevisions.IDFUnits.Inch;
                  case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                     return clsECADRevisions.IDFUnits.Mil;
                  }
               }
            }
         }
         return clsECADRevisions.IDFUnits.Metric;
      }

      public static EDMDDataSet FromUDT(string boardName, clsRevision objRev, bool asBaseline, UnitsEnum units, AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes, string msgType="", bool ignoreBoardExtrusions = false)
      {
         EDMDDataSet returnObject = new EDMDDataSet();
         System.Version ver = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;

         // The header records the executing assembly's version as the post-processor version and
         // the current OS user as the creator.
         returnObject.Header = new EDMDHeader("PCB Design",
                                              "MCADSYSTEM",
                                              "ExampleCo",
                                              "SOLIDWORKS",
                                              "",
                                              ver.ToString(),
                                              Environment.UserName,
                                              version);
         returnObject.Body = EDMDDataSetBody.FromUDT(boardName, objRev, units, angUnits, asBaseline, version, scope, ref boardId, ref changes, msgType, ignoreBoardExtrusions);
         // Set before SetAsBaseline or SetChanges, which both check it; for IDX_3_0 neither of
         // them creates a process instruction.
         returnObject.Version = version;

         if (asBaseline)
         {
            returnObject.SetAsBaseline();
         }
         else
         {
            // changes was passed by ref to the body builder, so this uses whatever the body filled
            // in.
            returnObject.SetChanges(changes); 
         }
         // Runs last, so the body's unit-length entry is replaced by the requested units.
         returnObject.SetGlobalUnits(units);
         return returnObject;
      }

      public clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref clsECADRevisions currentVer, ref clsImportError[] objErrs, EDMDMain.EDMDBoardInfo boardInfo, string msgType = "", DateTime fileTime = default(DateTime))
      {
         // Units are resolved and pushed into the body, and the body gets a parent link to this
         // dataset before converting. The body's result replaces currentVer and is also returned.
         Body.SetUnits(GetUnits());
         Body.parent = this;
         currentVer = Body.ToUDT(fileName, changes, ref currentVer, boardInfo, ref objErrs, msgType, fileTime);
         return currentVer;
      }

      #region "Constrcutors"
      public EDMDDataSet()
      {  
         Header = new EDMDHeader5();
         Body = new EDMDDataSetBody5();
      }
      #endregion
      /// <summary>
      /// Attaches a send-information instruction in place of any change set; has no effect for
      /// IDX_3_0.
      /// </summary>
      public void SetAsBaseline()
      { 
         if (Version != Namespaces.EDMDSchemaVersion.IDX_3_0)
         {
            ProcessInstruction = new EDMDProcessInstructionSendInformation();
         }
      }
      public bool HasChanges()
      {
         if (ProcessInstruction == null)
            return false;

         return ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges);
      }

      /// <summary>
      /// changeId is written only when a send-changes instruction returns change data, and it takes
      /// the version of history entry 0. The method returns null when there is no instruction or it
      /// has another type.
      /// </summary>
      public EDMDChanges GetChanges(ref long changeId)
      {
         if (ProcessInstruction != null)
         {
            if (ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
            {
               EDMDChanges returnChanges = ((EDMDProcessInstructionSendChanges)(this.ProcessInstruction)).GetEDMDChanges();
               if (returnChanges != null)
               {
                  changeId = returnChanges.GetVersionFromHistory(0);
               }
               return returnChanges;
            }
         }

         return null;
      }
      /// <summary>
      /// Has no effect until an instruction exists.
      /// </summary>
      public void SetChangeId(string id)
      {
         if (ProcessInstruction != null)
         {
            ProcessInstruction.id = id;
         }
      }

      /// <summary>
      /// Replaces the instruction with a send-changes one that carries the abstract changes; the
      /// actor comes from the first abstract change, or stays empty when there are none.
      /// </summary>
      public void SetChanges(EDMDChanges changes)
      {
         //need to use a particular unique ID that is related to the board project
         string actor = "";

         if (Version != Namespaces.EDMDSchemaVersion.IDX_3_0)
         {
            if (changes != null && changes.AbstractChanges!=null)
            {
               actor = changes.AbstractChanges[0].Actor;
            }
            ProcessInstruction = new EDMDProcessInstructionSendChanges( actor , changes != null ? changes.AbstractChanges : null);
         }
      }
   }
}
