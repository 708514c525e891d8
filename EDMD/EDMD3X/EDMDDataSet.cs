/*
 * Wraps an EDMD data set made of a header, a body and a process instruction, and converts it to
 * and from the revision model used elsewhere. FromUDT builds a new set from a revision, fills the
 * body first, and then marks the set as either a baseline or a change set. ToUDT sets the body's
 * units and parent before handing the import to the body. Whether a set carries changes depends on
 * its process instruction being exactly an EDMDProcessInstructionSendChanges, and GetChanges,
 * HasChanges and CopyChangesTo all use that test. Board identity and units are found by trying
 * several sources in a fixed order and falling back to defaults.
 */
using System;
using System.Windows.Forms;
using cwUDTDEF;
using cwOPTDEF;

namespace EDMD3X
{
    [EDMDRoot("foundation")]
    public class EDMDDataSet : EDMDBase
    {
        /// <summary>
        /// The sequence an item is written under: NONE (0) is the baseline side of a change,
        /// CHANGECOMPRESPONSE (1) the changed side.
        /// </summary>
        public enum ChangeImpactEnum
        {
            NONE = 0,
            CHANGECOMPRESPONSE = 1
        }

        /// <summary>
        /// Most methods below check these three parts for null before using them, since any of them
        /// can be absent.
        /// </summary>
        public EDMDHeader Header;
        public EDMDDataSetBody Body;
        public EDMDProcessInstruction ProcessInstruction;

        /// <summary>
        /// Kept only in memory and not serialized. SetAsBaseline and SetChanges read it to skip the
        /// process instruction for IDX32, so it must be set before either of them is called.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        Namespaces.EDMDSchemaVersion Version;

        /// <summary>
        /// Set the schema version to use for the edmd file
        /// </summary>
        /// <param name="version"></param>
        public void SetVersion(Namespaces.EDMDSchemaVersion version)
        {
            this.Version = version;
            // The body keeps its own copy of the version, so both are updated. A null body is
            // skipped and gets no version unless SetVersion is called again later.
            if (this.Body != null)
            {
                this.Body.version = version;
            }
        }


        /// <summary>
        /// Get info about a board out of a ECAD data file
        /// </summary>
        /// <returns></returns>
        public EDMDMain.EDMDBoardInfo GetBoardParamsFromAllegro()
        {
            EDMDUserProperty prop = null;
            string boardName = "";
            Int64 lTicks = 0;
            string boardDateStr = "";


            //Allegro
            if (this.Body == null) return null;
            // Every external source is scanned. A source named IDX_DESIGN_SUMMARY, in any case,
            // supplies the board name from its IDX_DESIGN_FILE property, and a later matching
            // source overwrites an earlier one.
            if (this.Body.ExternalSources() != null)
            {
                foreach (EDMDExternalSource src in this.Body.ExternalSources())
                {
                    if (src.Name != "")
                    {
                        if (src.Name.ToUpper() == "IDX_DESIGN_SUMMARY")
                        {
                            prop = this.GetPropertyByName("IDX_DESIGN_FILE", src.UserProperty);
                            if (prop != null)
                            {
                                boardName = prop.GetValue();
                                if (boardName != "")
                                {
                                    // Every occurrence of the two extensions in the two exact
                                    // casings is removed, so "main.brd" becomes "main", while a
                                    // mixed casing such as ".Brd" stays.
                                    boardName = boardName.Replace(".brd", "");
                                    boardName = boardName.Replace(".BRD", "");
                                    boardName = boardName.Replace(".sldasm", "");
                                    boardName = boardName.Replace(".SLDASM", "");
                                }
                            }
                        }
                    }
                }
            }
            if (boardName != "")
            {
                // The value GetChanges writes back is read as DateTime ticks and appended in the
                // current culture's format, giving ALG::name::time. Without a change instruction,
                // or with a zero value, only ALG::name is returned.
                if (GetChanges(ref lTicks) != null)
                {
                    if (lTicks != 0)
                    {
                        boardDateStr = new DateTime(lTicks).ToString();
                        return new EDMDMain.EDMDBoardInfo(@"ALG::" + boardName + "::" + boardDateStr);
                    }
                    else
                    {
                        return new EDMDMain.EDMDBoardInfo(@"ALG::" + boardName);
                    }
                }
                else
                {
                    return new EDMDMain.EDMDBoardInfo(@"ALG::" + boardName);
                }
            }
            // No matching source, or an empty design file name, gives null, which lets
            // GetBoardParams go on to its other lookups.
            return null;
        }

        /// <summary>
        /// Appends this set's change transactions to destDataSet and copies the items each change
        /// refers to from this body into the destination body. It returns the sum of the counts
        /// CopyCompleteItemTo reports. destDataSet.Body is passed by ref to that call, which may
        /// replace it.
        /// </summary>
        public int CopyChangesTo(ref EDMDDataSet destDataSet, bool copyReference)
        {

            int nCount = 0;
            EDMDTransaction[] changes = null;
            EDMDProcessInstructionSendChanges dstProcIns = null;

            // Set the dst process instruction
            if (destDataSet != null)
            {
                if (destDataSet.ProcessInstruction != null)
                {
                    // An existing destination instruction that is not a send-changes instruction
                    // leaves dstProcIns null, so nothing is copied.
                    if (destDataSet.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                    {
                        dstProcIns = (EDMDProcessInstructionSendChanges)destDataSet.ProcessInstruction;
                    }
                }
                else
                {
                    // A destination with no instruction at all gets a new send-changes instruction
                    // and so becomes a change set.
                    dstProcIns = new EDMDProcessInstructionSendChanges("MCADSYSTEM", null);
                    destDataSet.ProcessInstruction = dstProcIns;
                }

            }

            // Only an empty destination id is filled from this set's id, so a destination that
            // already has an id keeps it across repeated copies.
            if ((this.ProcessInstruction != null) && (dstProcIns != null))
            {
                // Copy Change Header
                if (dstProcIns.id == "") destDataSet.SetChangeId(this.ProcessInstruction.id);

                // Check Process instruction for changes
                if (this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                {
                    changes = ((EDMDProcessInstructionSendChanges)this.ProcessInstruction).Changes;
                    if (changes != null)
                    {
                        foreach (EDMDTransaction transaction in changes)
                        {
                            EDMD.Common.AddItem<EDMDTransaction>(ref dstProcIns.Changes, transaction, "", false);
                            if (transaction.Change != null)
                            {
                                foreach (EDMDChange change in transaction.Change)
                                {
                                    
                                    // Counts accumulate over every change of every transaction; a
                                    // transaction whose Change array is null adds nothing.
                                    nCount += this.Body.CopyCompleteItemTo(change, ref destDataSet.Body, copyReference);

                                }
                            }
                        }
                    }
                }
            }
            return nCount;
        }



        /// <summary>
        /// Get info about a board out of a ECAD data file
        /// </summary>
        /// <returns></returns>
        public EDMDMain.EDMDBoardInfo GetBoardParams()
        {

            // Tries four lookups in order: the external-source lookup (skipped when the static
            // EDMDMain.Version is v12), an assembly item marked as board outline, the body's
            // GetBoardNameProE, and finally the number of the last assembly item that had an
            // identifier.
            EDMDItem[] items = null;
            EDMDMain.EDMDBoardInfo info = null;
            string rootItemNumber = "";

            //1. Search for Allegro info
            if (EDMDMain.Version != Namespaces.EDMDSchemaVersion.v12)
            {
                // Uses the static EDMDMain.Version rather than this set's own Version field.
                info = this.GetBoardParamsFromAllegro();
            }
            if (info != null)
            {
                return info;
            }

            if (this.Body == null) return null;

            items = this.GetItemsByType("assembly", this.Body.Items());
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.Identifier != null)
                    {
                        // Overwritten for each assembly item that has an identifier, so the last
                        // such item becomes the final fallback.
                        rootItemNumber = item.Identifier.Number;
                    }

                    // An item qualifies when its instance name is BOARDOUTLINE, or when it has a
                    // user property keyed BOARDOUTLINE, or a property keyed TYPE whose value is
                    // BOARDOUTLINE. All of these comparisons ignore case, and a later qualifying
                    // item overwrites info.
                    if ((item.ItemInstance != null) && (item.Identifier != null))
                    {
                        if (item.ItemInstance.InstanceName != null)
                        {
                            if ((item.ItemInstance.InstanceName.ObjectName != "") && (item.ItemInstance.InstanceName.ObjectName.ToUpper() == "BOARDOUTLINE"))
                            {
                                info = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                            }
                        }

                        if (item.ItemInstance.UserProperty != null)
                        {
                            foreach (EDMD3X.EDMDUserProperty prop in item.ItemInstance.UserProperty)
                            {
                                if (prop.Key.ObjectName != "")
                                {
                                    //Allegro			
                                    if ((prop.Key.ObjectName.ToUpper() == "BOARDOUTLINE") ||
                                    ((prop.Key.ObjectName.ToUpper() == "TYPE") &&
                                    (prop.GetValue().ToUpper() == "BOARDOUTLINE")))
                                    {
                                        info = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            //Try UG/ProE way
            if (info == null)
            {
                // Reached only when no item qualified. An empty name from the body falls through
                // to rootItemNumber, and if that is also empty the result is null.
                string boardNameProE = Body.GetBoardNameProE();
                if (boardNameProE != "")
                {
                    info = new EDMDMain.EDMDBoardInfo(boardNameProE);
                }
                else if (rootItemNumber != "")
                {
                    info = new EDMDMain.EDMDBoardInfo(rootItemNumber);
                }
            }

            return info;
        }

        /// <summary>
        /// Returns true only when the header names a global length unit and the body's UnitLength
        /// has that same id; globalUnits is then parsed from the body's Fundamental string.
        /// Otherwise globalUnits is left untouched and false is returned.
        /// </summary>
        bool GetGlobalUnits(ref UnitsEnum globalUnits)
        {
            string globalUnitLength = "";

            if (this.Header != null)
            {
                globalUnitLength = this.Header.GlobalUnitLength;
                if (!String.IsNullOrEmpty(globalUnitLength))
                {
                    if (this.Body != null)
                    {
                        if ((this.Body.UnitLength != null) && (this.Body.UnitLength.id == globalUnitLength))
                        {
                            globalUnits = UnitsFromString(this.Body.UnitLength.Fundamental);
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        public void SetGlobalUnits(UnitsEnum units)
        {
            if (this.Header != null)
            {
                // The same id is written to both header and body so that GetGlobalUnits finds them
                // matching on a later read. If either part is missing it is skipped, and that
                // match then fails.
                this.Header.GlobalUnitLength = "ITEM_UNIT_LENGTH";
            }
            if (this.Body != null)
            {
                this.Body.UnitLength = new EDMDUnitLength("ITEM_UNIT_LENGTH", "", UnitsToFundamentalString(units));
            }
        }

        /// <summary>
        /// Global units take precedence. Otherwise the first external source whose IDX_DESIGN_UNITS
        /// value is one of the three known strings decides, and if none matches the result is
        /// Metric.
        /// </summary>
        UnitsEnum GetUnits()
        {
            EDMDUserProperty prop = null;
            UnitsEnum units = UnitsEnum.Metric;

            if (GetGlobalUnits(ref units))
            {
                return units;
            }

            //Allegro
            if ((this.Body != null) && (this.Body.ExternalSources() != null))
            {
                foreach (EDMDExternalSource src in this.Body.ExternalSources())
                {
                    prop = src.GetPropertyByName("IDX_DESIGN_UNITS", src.UserProperty);
                    if (prop != null)
                    {
                        // An unrecognized value does not stop the search; the loop moves on to the
                        // next source.
                        switch (prop.GetValue())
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
            return EDMDBase.UnitsEnum.Metric;
        }
        /// <summary>
        /// Uses the same source lookup and mapping as GetUnits but returns the IDF unit enum, and
        /// it never consults the global units.
        /// </summary>
        clsECADRevisions.IDFUnits GetIDFUnits()
        {
            EDMDUserProperty prop = null;
            if ((this.Body != null) && (this.Body.ExternalSources() != null))
            {
                foreach (EDMDExternalSource src in this.Body.ExternalSources())
                {
                    prop = src.GetPropertyByName("IDX_DESIGN_UNITS", src.UserProperty);
                    if (prop != null)
                    {
                        switch (prop.GetValue())
                        {
                            case "IDX_DESIGN_SUMMARY_UNITS_MM": return clsECADRevisions.IDFUnits.Metric;
                            case "IDX_DESIGN_SUMMARY_UNITS_INCH": return clsECADRevisions.IDFUnits.Inches;
                            case "IDX_DESIGN_SUMMARY_UNITS_MIL": return clsECADRevisions.IDFUnits.Mils;
                        }
                    }
                }
            }
            return clsECADRevisions.IDFUnits.Metric;
        }



        /// <summary>
        /// Get a EDDMDataSet object out of a Changed board
        /// </summary>
        /// <param name="boardName"></param>
        /// <param name="objRev">The UDT revision to be saved</param>
        /// <param name="asBaseline"></param>
        /// <param name="units">Units to be used when creating EDMD file</param>
        /// <param name="angUnits">Angular units to be used</param>
        /// <param name="version"></param>
        /// <param name="scope"></param>
        /// <param name="boardId"></param>
        /// <param name="changes"></param>
        /// <param name="msgType"></param>
        /// <returns></returns>
        public static EDMDDataSet FromUDT(string boardName, clsRevision objRev, bool asBaseline, UnitsEnum units, AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes, string msgType = "")
        {
            EDMDDataSet newEDMD = new EDMDDataSet();

            // The executing assembly's version is recorded as the post-processor version, and the
            // current OS user name as the creator.
            Version vertmp = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;
            newEDMD.Header = new EDMDHeader("PCB Design", "MCADSYSTEM", "ExampleCo", "SOLIDWORKS", "", vertmp.ToString(), Environment.UserName, version);
            // The body is built first because it fills changes through the ref parameter, and
            // SetChanges then reads that value.
            newEDMD.Body = EDMDDataSetBody.FromUDT(boardName, objRev, units, angUnits, asBaseline, version, scope, ref boardId, ref changes, msgType);
            // Set before SetAsBaseline or SetChanges, because both read it to decide whether to
            // create a process instruction. The body already received the version through its own
            // FromUDT.
            newEDMD.Version = version;
            if (asBaseline)
            {
                newEDMD.SetAsBaseline();
            }
            else
            {
                newEDMD.SetChanges(changes);
            }
            // Writes matching unit ids into the new header and body, so GetGlobalUnits on this set
            // later returns these units.
            newEDMD.SetGlobalUnits(units);

            return newEDMD;
        }


        /// <summary>
        /// Save an EDMDDataSet object into a UDT revision for saving in the edbmod 
        /// </summary>
        /// <param name="fileName">extract edmd file to read from</param>
        /// <param name="changes"></param>
        /// <param name="currentVer"></param>
        /// <param name="objErrs"></param>
        /// <param name="boardInfo"></param>
        /// <returns></returns>
        public clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref clsECADRevisions currentVer, ref clsImportError[] objErrs, EDMDMain.EDMDBoardInfo boardInfo, DateTime fileTime)
        {
            // Units are resolved here, from the global units or the external sources, and given to
            // the body before the import. The body is also linked back to this set through parent.
            this.Body.SetUnits(GetUnits());
            this.Body.parent = this;

            // The body's result is stored in currentVer and also returned, so callers get the same
            // object either way.
            currentVer = this.Body.ToUDT(fileName, changes, ref currentVer, boardInfo, ref objErrs, fileTime);

            return currentVer;
        }

        /// <summary>
        /// Starts with the version-5 header and body types; FromUDT replaces both.
        /// </summary>
        public EDMDDataSet()
        {
            Header = new EDMDHeader5();
            Body = new EDMDDataSetBody5();
        }

        public void SetAsBaseline()
        {
            // For IDX32 nothing is assigned, so any existing ProcessInstruction is left as it was.
            if (this.Version != Namespaces.EDMDSchemaVersion.IDX32)
            {
                this.ProcessInstruction = new EDMDProcessInstructionSendInformation();
            }
        }

        public bool HasChanges()
        {
            if (this.ProcessInstruction == null) return false;
            // The type test is exact, here and in GetChanges and CopyChangesTo, so a subclass of
            // EDMDProcessInstructionSendChanges does not count as a change set.
            return (this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges));
        }


        public EDMDChanges GetChanges(ref Int64 changeId)
        {
            if ((this.ProcessInstruction != null) && (this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges)))
            {
                EDMDChanges retValue = ((EDMDProcessInstructionSendChanges)this.ProcessInstruction).GetEDMDChanges();
                if (retValue != null)
                {
                    // changeId receives whatever GetVersionFromHistory(0) reports. It stays
                    // unchanged when the instruction yields no changes.
                    changeId = retValue.GetVersionFromHistory(0);
                }
                return retValue;
            }

            return null;
        }

        public void SetChangeId(string id)
        {
            // Without a process instruction the id is dropped.
            if (this.ProcessInstruction != null)
            {
                this.ProcessInstruction.id = id;
            }
        }

        public void SetChanges(EDMDChanges changes)
        {
            string actor = "";

            // IDX32 gets no process instruction at all, as in SetAsBaseline.
            if (this.Version != Namespaces.EDMDSchemaVersion.IDX32)
            {
                // The actor is taken from the first abstract change. With null changes or a null
                // AbstractChanges it stays empty, and the instruction is created with no changes.
                if (changes != null)
                {
                    if (changes.AbstractChanges != null)
                    {
                       actor = changes.AbstractChanges[0].Actor;
                    }
                }

                this.ProcessInstruction = new EDMDProcessInstructionSendChanges(actor, changes != null ? changes.AbstractChanges : null);
            }
        }
    }
}
