/*
 * Wraps a board-data exchange document (header, body and an optional process instruction) for
 * reading and writing. On export, FromUDT builds the header and body from a revision object, marks
 * the set as a baseline or as a change set, and writes the global length unit. On import, the
 * board identity comes from a design-summary source, then outline-marked assembly items, then
 * fallback names, and ToUDT converts the body using the units found. Several methods depend on the
 * private Version field: SetAsBaseline and SetChanges do nothing while it is NotSpecified, so it
 * must be set first. Change sets can be merged into another data set with CopyChangesTo.
 */
using System;

namespace EDMD
{
    [EDMDRoot("foundation")]
    public class EDMDDataSet : EDMDBase
    {
        public EDMDHeader Header;
        public EDMDDataSetBody Body;
        public EDMDProcessInstruction ProcessInstruction;
        /// <summary>
        /// Not serialized; FromUDT assigns it directly, while SetVersion also pushes it into the
        /// body when one exists.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore] Namespaces.EDMDSchemaVersion Version;

        public void SetVersion(Namespaces.EDMDSchemaVersion version)
        {
            this.Version = version;
            if (this.Body != null)
                Body.version = version;
        }

        /// <summary>
        /// Reads the board name from a design-summary external source and, when the data set
        /// carries changes, adds a change timestamp. Returns null if there is no body or no name is
        /// found.
        /// </summary>
        public EDMDMain.EDMDBoardInfo GetBoardParamsFromAllegro()
        {
            EDMDUserProperty prop = null;
            string strBoardName = "";
            DateTime changedDateTime = DateTime.MinValue;
            long changedDateTimeL = 0;
            string strChangedDT = "";

            if (this.Body == null)
                return null;

            //external sources
            if (this.Body.ExternalSources() != null)
            {
                // Every matching source is visited, so the last one that has the design-file
                // property decides the name, even if its value is empty.
                foreach (EDMDExternalSource source in this.Body.ExternalSources())
                {
                    if (source.Name != "" && source.Name.ToUpper() == "IDX_DESIGN_SUMMARY")
                    {
                        prop = GetPropertyByName("IDX_DESIGN_FILE", source.UserProperty);
                        if (prop != null)
                        {
                            strBoardName = prop.GetValue();
                            if (strBoardName != "")
                            {
                                // Removes the listed extensions anywhere in the string, in either
                                // all-lower or all-upper case. For example "main.brd" becomes
                                // "main"; "main.Brd" is left unchanged.
                                strBoardName = strBoardName.Replace(".brd", "");
                                strBoardName = strBoardName.Replace(".BRD", "");
                                strBoardName = strBoardName.Replace(".sldasm", "");
                                strBoardName = strBoardName.Replace(".SLDASM", "");
                            }
                        }
                    }
                }
            }

            if (strBoardName != "")
            {
                // GetChanges returns null unless the process instruction is exactly a send-changes
                // instruction. In that case only the bare name is used.
                if (GetChanges(ref changedDateTimeL) != null)
                {
                    if (changedDateTimeL != 0)
                    {
                        // The change id is read as DateTime ticks, and ToString uses the current
                        // culture's format. The result looks like "ALG::main::<date time>".
                        changedDateTime = new DateTime(changedDateTimeL);
                        strChangedDT = changedDateTime.ToString();
                        return new EDMDMain.EDMDBoardInfo("ALG::" + strBoardName + "::" + strChangedDT);
                    }
                    else
                        return new EDMDMain.EDMDBoardInfo("ALG::" + strBoardName);
                }
                else
                    return new EDMDMain.EDMDBoardInfo("ALG::" + strBoardName);
            }
            else
                return null;
        }

        /// <summary>
        /// Appends this set's transactions to the destination's send-changes instruction and copies
        /// each changed item into the destination body. Returns the sum of the per-item counts from
        /// CopyCompleteItemTo.
        /// </summary>
        public int CopyChangesTo(ref EDMDDataSet destDataSet, bool copyReference)
        {
            int inRet = 0;
            EDMDChange[] changes;
            EDMDTransaction[] transactions = null;
            EDMDProcessInstructionSendChanges sendChangesPI = null;

            if (destDataSet != null)
            {
                if (destDataSet.ProcessInstruction != null)
                {
                    // This is an exact type match. If the destination holds any other instruction,
                    // sendChangesPI stays null and the method returns 0 without copying.
                    if (destDataSet.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                        sendChangesPI = (EDMDProcessInstructionSendChanges)destDataSet.ProcessInstruction;
                }
                else
                {
                    // A destination with no instruction gets a new send-changes instruction, so a
                    // fresh data set can receive changes.
                    sendChangesPI = new EDMDProcessInstructionSendChanges("MCAD", null);
                    destDataSet.ProcessInstruction = (EDMDProcessInstruction)sendChangesPI;
                }
            }

            if (this.ProcessInstruction != null && sendChangesPI != null)
            {
                // The source id is taken only when the destination instruction has no id yet, so
                // an id already set on the destination is kept.
                if (sendChangesPI.id == "")
                    destDataSet.SetChangeId(this.ProcessInstruction.id);


                if (this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                {
                    transactions = ((EDMDProcessInstructionSendChanges)this.ProcessInstruction).Changes;
                    if (transactions != null)
                    {
                        foreach (EDMDTransaction transaction in transactions)
                        {
                            Common.AddItem<EDMDTransaction>(ref sendChangesPI.Changes, transaction, "", false);
                            changes = transaction.Change;
                            if (changes != null)
                            {
                                foreach (EDMDChange change in changes)
                                {
                                    // Items are copied from this body and can change or replace
                                    // the destination body, which is passed by ref.
                                    inRet += this.Body.CopyCompleteItemTo(change, ref destDataSet.Body, copyReference);
                                }
                            }
                        }
                    }
                }
            }

            return inRet;
        }

        /// <summary>
        /// Picks the board identity in priority order: the design-summary lookup (skipped when the
        /// global schema version is v12), then an assembly item marked as the board outline, then
        /// the body's alternate board name, then the number of the last assembly item with an
        /// identifier.
        /// </summary>
        public EDMDMain.EDMDBoardInfo GetBoardParams()
        {
            EDMDItem[] items = null;
            EDMDMain.EDMDBoardInfo boardInfo = null;
            string boardName = "";

            if (EDMDMain.Version != Namespaces.EDMDSchemaVersion.v12)
            {
                boardInfo = this.GetBoardParamsFromAllegro();
                if (boardInfo != null)
                    return boardInfo;
            }

            if (this.Body == null)
                return null;

            items = this.GetItemsByType("assembly", this.Body.Items());
            if (items != null)
            {
                // No loop breaks, so the last matching item wins both for boardInfo and for the
                // fallback boardName.
                foreach (EDMDItem item in items)
                {
                    if (item.Identifier != null)
                    {
                        boardName = item.Identifier.Number;
                    }
                    // Identifier must also be non-null because every match below builds the info
                    // from Identifier.Number.
                    if (item.ItemInstance != null && item.Identifier != null)
                    {
                        if (item.ItemInstance.InstanceName != null)
                        {
                            if (item.ItemInstance.InstanceName.ObjectName != "" && item.ItemInstance.InstanceName.ObjectName.ToUpper() == "BOARDOUTLINE")
                            {
                                boardInfo = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                            }
                        }

                        // An item counts as the outline if a property key is BOARDOUTLINE, or if a
                        // TYPE property has the value BOARDOUTLINE. Both comparisons ignore case.
                        if (item.ItemInstance.UserProperty != null)
                        {
                            foreach (EDMDUserProperty prop in item.ItemInstance.UserProperty)
                            {
                                if (prop.Key.ObjectName != "")
                                {
                                    if (prop.Key.ObjectName.ToUpper() == "BOARDOUTLINE")
                                    {
                                        boardInfo = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                                    }
                                    else if (prop.Key.ObjectName.ToUpper() == "TYPE" && prop.GetValue().ToUpper() == "BOARDOUTLINE")
                                    {
                                        boardInfo = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            if (boardInfo == null)
            {
                // Used only when no outline item was found. A non-empty alternate name takes
                // precedence over the assembly number.
                string sProBoardName = this.Body.GetBoardNameProE();
                if (sProBoardName != "")
                {
                    boardInfo = new EDMDMain.EDMDBoardInfo(sProBoardName);
                }
                else if (boardName != "")
                {
                    boardInfo = new EDMDMain.EDMDBoardInfo(boardName);
                }
            }
            return boardInfo;
        }

        /// <summary>
        /// The header names a unit id, and it counts only if the body's UnitLength has that same
        /// id. Then the body's fundamental unit string is converted and true is returned. Otherwise
        /// globalUnits is left untouched.
        /// </summary>
        bool GetGlobalUnits(ref EDMDBase.UnitsEnum globalUnits)
        {
            string reflengUnit = "";
            if (this.Header != null)
            {
                reflengUnit = this.Header.GlobalUnitLength;
                if ((!string.IsNullOrEmpty(reflengUnit)) && (this.Body != null))
                {
                    if (this.Body.UnitLength != null && this.Body.UnitLength.id == reflengUnit)
                    {
                        globalUnits = UnitsFromString(this.Body.UnitLength.Fundamental);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Writes the same id to the header and to the body's unit definition, so GetGlobalUnits
        /// can resolve it when the set is read back.
        /// </summary>
        public void SetGlobalUnits(EDMDBase.UnitsEnum units)
        {
            if (this.Header != null)
                this.Header.GlobalUnitLength = "ITEM_UNIT_LENGTH";

            if (this.Body != null)
                this.Body.UnitLength = new EDMDUnitLength("ITEM_UNIT_LENGTH", "", UnitsToFundamentalString(units));
        }

        /// <summary>
        /// The global unit wins. Otherwise the first external source whose design-units property
        /// has one of the three known values decides. With no match the result is Metric.
        /// </summary>
        EDMDBase.UnitsEnum GetUnits()
        {
            EDMDUserProperty prop = null;
            EDMDBase.UnitsEnum units = UnitsEnum.Metric;
            string strUnitValue = "";

            if(GetGlobalUnits(ref units))
                return units;

            if (this.Body != null && this.Body.ExternalSources() != null)
            {
                for (int i = 0; i < this.Body.ExternalSources().Length; i++)
                {
                    prop = this.Body.ExternalSources()[i].GetPropertyByName("IDX_DESIGN_UNITS", this.Body.ExternalSources()[i].UserProperty);
                    if (prop != null)
                    {
                        strUnitValue = prop.GetValue();
                        // An unrecognized value does not stop the search; the loop goes on to the
                        // next source.
                        switch (strUnitValue)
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
        /// Same design-units lookup as GetUnits, but mapped to the revision's unit enum, with mil
        /// mapped to TH. It ignores the header's global unit and defaults to MM.
        /// </summary>
        cwUDTDEF.clsECADRevisions.IDFUnits GetIDFUnits()
        {
            EDMDUserProperty prop = null;
            string strUnitValue = "";

            if (this.Body != null && this.Body.ExternalSources() != null)
            {
                for (int i = 0; i < this.Body.ExternalSources().Length; i++)
                {
                    prop = this.Body.ExternalSources()[i].GetPropertyByName("IDX_DESIGN_UNITS", this.Body.ExternalSources()[i].UserProperty);
                    if (prop != null)
                    {
                        strUnitValue = prop.GetValue();
                        switch (strUnitValue)
                        {
                            case "IDX_DESIGN_SUMMARY_UNITS_MM":
                                return cwUDTDEF.clsECADRevisions.IDFUnits.MM;
                            case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                                return cwUDTDEF.clsECADRevisions.IDFUnits.IN;
                            case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                                return cwUDTDEF.clsECADRevisions.IDFUnits.TH;
                        }
                    }
                }
            }

            return cwUDTDEF.clsECADRevisions.IDFUnits.MM;

        }

        /// <summary>
        /// Builds an exportable data set from a revision. boardId and changes are passed by ref
        /// into the body builder, so the caller sees the values it assigns.
        /// </summary>
        public static EDMDDataSet FromUDT(string boardName, cwUDTDEF.clsRevision objRev, bool asBaseline, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes)
        {
            EDMDDataSet dataSet = new EDMDDataSet();
            System.Version assemblyVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;
            // The post-processor version is this assembly's version and the creator is the current
            // OS user. The header also records history and version properties unless the version
            // is NotSpecified.
            dataSet.Header = new EDMDHeader("PCB Design", objRev.Owner.ToString(), "DS", "SOLIDWORKS", "", assemblyVersion.ToString(), Environment.UserName, version);

            dataSet.Body = EDMDDataSetBody.FromUDT(boardName, objRev, units, angUnits, asBaseline, version, scope, ref boardId, ref changes);
            // Must be set before SetAsBaseline or SetChanges, because both methods do nothing
            // while the version is NotSpecified.
            dataSet.Version = version;
            if (asBaseline)
                dataSet.SetAsBaseline();
            else
                dataSet.SetChanges(changes);

            // Runs after the body exists, so both the header reference and the body unit
            // definition are written.
            dataSet.SetGlobalUnits(units);

            return dataSet;
        }

        /// <summary>
        /// Requires a non-null Body. Units are resolved and the parent link is set before the body
        /// converts itself, because both are set before the conversion call.
        /// </summary>
        public cwUDTDEF.clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref cwUDTDEF.clsECADRevisions currentVer, ref cwUDTDEF.clsImportError[] objErrs, EDMDMain.EDMDBoardInfo boardInfo, DateTime fileTime)
        {
            this.Body.SetUnits(this.GetUnits());
            this.Body.parent = this;
            currentVer = this.Body.ToUDT(fileName, changes, ref currentVer, boardInfo, ref objErrs, fileTime);

            return currentVer;
        }

        /// <summary>
        /// The default header and body are the derived 5 types.
        /// </summary>
        public EDMDDataSet()
        {
            this.Header = new EDMDHeader5();
            this.Body = new EDMDDataSetBody5();
        }

        /// <summary>
        /// A baseline is marked by a send-information instruction. Without a known version the
        /// existing instruction is left in place.
        /// </summary>
        public void SetAsBaseline()
        {
            if (this.Version != Namespaces.EDMDSchemaVersion.NotSpecified)
                this.ProcessInstruction = new EDMDProcessInstructionSendInformation();
        }

        /// <summary>
        /// True only for an exact send-changes instruction; a subclass would not match.
        /// </summary>
        public bool HasChanges()
        {
            if (this.ProcessInstruction == null)
                return false;
            else
                return (this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges));
        }

        /// <summary>
        /// changeId is changed only when a change set is present, and is taken from the first entry
        /// of its version history.
        /// </summary>
        public EDMDChanges GetChanges(ref long changeId)
        {
            if (this.ProcessInstruction != null && this.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
            {
                EDMDChanges changes = ((EDMDProcessInstructionSendChanges)this.ProcessInstruction).GetEDMDChanges();
                if (changes != null)
                    changeId = changes.GetVersionFromHistory(0);
                return changes;
            }
            else
                return null;
        }

        public void SetChangeId(string id)
        {
            if (this.ProcessInstruction != null)
                this.ProcessInstruction.id = id;
        }

        /// <summary>
        /// The actor comes from the first abstract change; with no changes it stays empty. This
        /// replaces any existing instruction, but only when a version is set.
        /// </summary>
        public void SetChanges(EDMDChanges changes)
        {
            string strActor = "";
            if (this.Version != Namespaces.EDMDSchemaVersion.NotSpecified)
            {
                if (changes != null && changes.AbstractChanges != null)
                    strActor = changes.AbstractChanges[0].Actor;
                this.ProcessInstruction = new EDMDProcessInstructionSendChanges(strActor, changes != null ? changes.AbstractChanges : null);
            }
        }
    }

    /// <summary>
    /// The XmlInclude lets XmlSerializer accept an EDMDHeader5 instance wherever an EDMDHeader is
    /// declared, such as the data set's Header field.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMD.EDMDHeader5))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDHeader : EDMDBase
    {
        public string Description;
        public string CreatorName;
        public string CreatorCompany;
        public string CreatorSystem;
        public string PostProcessor;
        public string PostProcessorVersion;
        public string Creator;
        public string GlobalUnitLength;
        public string GlobalUnitAngle;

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
        }

        [EDMDElement("UserProperty", "foundation")]
        public EDMDUserProperty[] UserProperty;

        public EDMDHeader()
        { }

        /// <summary>
        /// Returns the last entry of the IDX_HISTORY record list. Returns null when that property
        /// or its record list is missing.
        /// </summary>
        public EDMDHistoryRecord GetLatestHistoryRecord()
        {
            EDMDHistory history = this.GetHistory();
            if (history != null)
            {
                if (history.HistoryRecords != null)
                    return history.HistoryRecords[history.HistoryRecords.Length - 1];
            }
            return null;
        }


        public EDMDHistory GetHistory()
        {
            EDMD.EDMDUserAnyProperty prop = GetAnyPropertyByName("IDX_HISTORY", this.UserProperty);
            if (prop != null)
            {
                return prop.GetValueAsEDMDHistory();
            }

            return null;
        }

        /// <summary>
        /// Besides copying the creator fields, a known schema version adds two user properties:
        /// IDX_VERSION with the version's string value, and IDX_HISTORY with one record, numbered
        /// 1, stamped with the local time.
        /// </summary>
        public EDMDHeader(string desc, string creatorName, string creatorCompany, string creatorSystem, string postProcessor, string postProcessorVer, string creator, Namespaces.EDMDSchemaVersion schemaVersion)
        {
            this.Description = desc;
            this.Creator = creator;
            this.CreatorCompany = creatorCompany;
            this.CreatorName = creatorName;
            this.CreatorSystem = creatorSystem;
            this.PostProcessor = postProcessor;
            this.PostProcessorVersion = postProcessorVer;

            if (schemaVersion != Namespaces.EDMDSchemaVersion.NotSpecified)
            {
                this.UserProperty = new EDMDUserProperty[2];
                this.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCAD", "IDX_VERSION"), StringEnum.GetStringValue(schemaVersion));
                // The timestamp uses abbreviated weekday and month names, a 24-hour clock and a
                // four-digit year, all in the current culture.
                this.UserProperty[1] = new EDMDUserAnyProperty(false, false, new EDMDName("MCAD", "IDX_HISTORY"), new EDMDHistory(new EDMDHistoryRecord[] { new EDMDHistoryRecord(1, creator, DateTime.Now.ToString("ddd MMM dd HH:mm:ss yyyy"), creatorSystem, postProcessorVer, "") }));
            }
        }

        /// <summary>
        /// Maps the IDX_FILE_TYPE property to the enum by exact, case-sensitive comparison with
        /// each member's string value. A missing or unknown value gives NotSpecified.
        /// </summary>
        public EDMDFFileType GetEDMDFileType()
        {
            EDMDUserProperty propFileType = GetPropertyByName("IDX_FILE_TYPE", UserProperty);
            if (propFileType != null)
            {
                if (propFileType.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Baseline))
                    return EDMDFFileType.Baseline;
                else if (propFileType.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Incremental))
                    return EDMDFFileType.Incremental;
                else if (propFileType.GetValue() == StringEnum.GetStringValue(EDMDFFileType.Customized))
                    return EDMDFFileType.Customized;
            }
            return EDMDFFileType.NotSpecified;
        }
    }

    [EDMDType("foundation", "EDMDHeader")]
    public class EDMDHeader5 : EDMDHeader
    {
        public EDMDHeader5()
        { }
    }
}
