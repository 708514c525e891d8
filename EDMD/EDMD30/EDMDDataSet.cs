/*
 * Holds one EDMD data set as a header, a body and an optional process instruction, and converts it
 * to and from cwUDTDEF revision objects. FromUDT builds the header and body and sets the schema
 * version. It then attaches either a baseline instruction or a change instruction and writes the
 * global length unit. ToUDT works out the units and hands the conversion to the body. The private
 * Version field decides whether any instruction is created, so it must be set before SetAsBaseline
 * or SetChanges is called. The other methods read the board name, the change list and the units
 * from the instruction, the external sources and the header.
 */
using System;
using System.Runtime.Remoting;
using System.Xml.Serialization;
using cwUDTDEF; //Need this for solidworks ecadrevisions object

namespace EDMD30
{
    [EDMDRoot("foundation")]
    public class EDMDDataSet : EDMDBase
    {
        #region "Properties"
        public EDMDHeader Header;
        public EDMDDataSetBody Body;
        /// <summary>
        /// Either a send-information instruction for a baseline or a send-changes instruction that
        /// carries transactions. HasChanges and GetChanges treat null as having no changes.
        /// </summary>
        public EDMDProcessInstruction ProcessInstruction;
        /// <summary>
        /// Schema version tested by SetAsBaseline and SetChanges; under v300 neither of them
        /// creates an instruction. It is set through SetVersion, or directly in FromUDT.
        /// </summary>
        [XmlIgnore()]
        private Namespaces.EDMDSchemaVersion Version;

        #endregion
        #region "Methods"

        /// <summary>
        /// Starts with the version-5 header and body subtypes; FromUDT replaces both.
        /// </summary>
        public EDMDDataSet()
        {
            Header = new EDMDHeader5();
            Body = new EDMDDataSetBody5();
        }

        /// <summary>
        /// Keeps the body's own version field in step with the data set's, but only when a body
        /// exists.
        /// </summary>
        public void SetVersion(Namespaces.EDMDSchemaVersion version)
        {
            Version = version;
            if (Body != null)
            {
                Body.version = version;
            }
        }

        /// <summary>
        /// Under v300 the existing ProcessInstruction is left as it was.
        /// </summary>
        public void SetAsBaseline()
        {
            if (Version != Namespaces.EDMDSchemaVersion.v300)
            {
                ProcessInstruction = new EDMDProcessInstructionSendInformation();
            }
        }

        public bool HasChanges()
        {
            if (ProcessInstruction == null)
                return false;

            // The type comparison is exact, so a subclass of the send-changes instruction does not
            // count as having changes.
            return ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges);
        }

        /// <summary>
        /// Returns the change list only when the instruction is exactly the send-changes type. In
        /// that case changeId is overwritten with GetVersionFromHistory(0) when the list is not
        /// null; otherwise changeId keeps the value the caller passed in.
        /// </summary>
        public EDMDChanges GetChanges(ref long changeId)
        {
            EDMDChanges changes = null;

            if ((ProcessInstruction != null) && (ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges)))
            {
                changes = ((EDMDProcessInstructionSendChanges)ProcessInstruction).GetEDMDChanges();
                if (changes != null)
                {
                    changeId = changes.GetVersionFromHistory(0);
                }
                return changes;
            }

            return null;
        }

        public void SetChangeId(string id)
        {
            if (ProcessInstruction != null)
            {
                ProcessInstruction.id = id;
            }
        }

        /// <summary>
        /// Replaces any existing instruction with a send-changes instruction. Its actor comes from
        /// the first abstract change, or is the empty string when there are no changes. Under v300
        /// nothing is changed.
        /// </summary>
        public void SetChanges(EDMDChanges changes)
        {
            string actor = "";

            if (Version != Namespaces.EDMDSchemaVersion.v300)
            {
                if ((changes != null) && (changes.AbstractChanges != null))
                {
                    actor = changes.AbstractChanges[0].Actor;
                }

                ProcessInstruction = new EDMDProcessInstructionSendChanges(actor, (changes != null) ? changes.AbstractChanges : null);
            }
        }

        /// <summary>
        /// Builds the board identifier from the IDX_DESIGN_FILE property of sources whose name is
        /// IDX_DESIGN_SUMMARY, compared in upper case. The loop does not stop at a match, so a
        /// later matching source can overwrite the value. Returns null when there is no body or no
        /// non-empty value is found.
        /// </summary>
        public EDMDMain.EDMDBoardInfo GetBoardParamsFromAllegro()
        {
            EDMDUserProperty UserProperty = null;
            string value = "";
            EDMDChanges changes = null;
            DateTime dateUpdated = DateTime.MinValue;
            long changeId = 0;
            string date = "";

            if (Body == null)
                return null;

            if (Body.ExternalSources() != null)
            {
                foreach (EDMDExternalSource object_dbExternalSource in Body.ExternalSources())
                {
                    if ((object_dbExternalSource.Name != "") && (object_dbExternalSource.Name.ToUpper() == "IDX_DESIGN_SUMMARY"))
                    {
                        UserProperty = GetPropertyByName("IDX_DESIGN_FILE", object_dbExternalSource.UserProperty);
                        if (UserProperty != null)
                        {
                            value = UserProperty.GetValue();

                            if (value != "")
                            {
                                // Replace is case-sensitive and removes every occurrence, not only
                                // a suffix: "Board1.brd" becomes "Board1", while "Board1.Brd"
                                // stays as it is.
                                value = value.Replace(".brd", "");
                                value = value.Replace(".BRD", "");
                                value = value.Replace(".sldasm", "");
                                value = value.Replace(".SLDASM", "");
                            }
                        }
                    }
                }
            }

            if (value != "")
            {
                changes = GetChanges(ref changeId);

                if (changes != null)
                {
                    if (changeId != 0)
                    {
                        // changeId is read as a tick count. For a nonzero value the result is
                        // "ALG::Board1::" followed by that date, formatted by the current
                        // culture's ToString.
                        dateUpdated = new DateTime(changeId);
                        date = dateUpdated.ToString();

                        return new EDMDMain.EDMDBoardInfo("ALG::" + value + "::" + date);
                    }
                    else
                    {
                        return new EDMDMain.EDMDBoardInfo( "ALG::" + value);

                    }

                }
                else
                {
                    // Without a change list there is no date part, so the result is just
                    // "ALG::Board1".
                    return new EDMDMain.EDMDBoardInfo("ALG::" + value);
                }
            }

            return null;

        }

        /// <summary>
        /// Appends this data set's transactions to the send-changes instruction of destDataSet and
        /// copies each changed item into the destination body. Returns the sum of the counts that
        /// CopyCompleteItemTo reports. A destination with no instruction gets a new one whose actor
        /// is "MCAD".
        /// </summary>
        public int CopyChangesTo(ref EDMDDataSet destDataSet, bool copyReference)
        {
            int ncount = 0;
            EDMDTransaction[] transactions = null;
            EDMDProcessInstructionSendChanges changeInstruction = null;

            if (destDataSet != null)
            {
                if (destDataSet.ProcessInstruction != null)
                {
                    if (destDataSet.ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                    {
                        changeInstruction = (EDMDProcessInstructionSendChanges)destDataSet.ProcessInstruction;
                    }
                }
                else
                {
                    changeInstruction = new EDMDProcessInstructionSendChanges("MCAD", null);
                    destDataSet.ProcessInstruction = changeInstruction;
                }

            }

            if ((ProcessInstruction != null) && (changeInstruction != null))
            {
                // changeInstruction stays null when destDataSet is null or already holds another
                // kind of instruction, and nothing is copied then.
                if (changeInstruction.id == "")
                {
                    // The destination keeps its own id unless that id is the empty string, in
                    // which case it takes the source's id.
                    destDataSet.SetChangeId(ProcessInstruction.id);
                }

                if (ProcessInstruction.GetType() == typeof(EDMDProcessInstructionSendChanges))
                {
                    transactions = ((EDMDProcessInstructionSendChanges)ProcessInstruction).Changes;
                    if (transactions != null)
                    {
                        foreach (EDMDTransaction trans in transactions)
                        {
                            // AddItem gets the destination list by ref, so it can replace the
                            // array. The items of each transaction's changes are then copied one
                            // by one.
                            EDMD.Common.AddItem<EDMDTransaction>(ref changeInstruction.Changes, trans, "", false);
                            if (trans.Change != null)
                            {
                                foreach (EDMDChange change in trans.Change)
                                {
                                    ncount += Body.CopyCompleteItemTo(change, ref destDataSet.Body, copyReference);
                                }
                            }
                        }

                    }
                }
            }
            return ncount;
        }

        /// <summary>
        /// Looks for the board in four places, in order. First it tries the design-file name,
        /// skipped when EDMDMain.Version is General. Next come the assembly items, then
        /// GetBoardNameProE. Last comes the identifier number of the last assembly item that has
        /// one.
        /// </summary>
        public EDMDMain.EDMDBoardInfo GetBoardParams()
        {
            EDMDItem[] items = null;
            EDMDMain.EDMDBoardInfo boardInfo = null;
            string itemId = "";

            if (EDMDMain.Version != cwUDTDEF.clsECADRevisions.cwPDMType.General)
            {
                boardInfo = GetBoardParamsFromAllegro();
                if (boardInfo != null)
                {
                    return boardInfo;
                }
            }


            if (Body == null)
                return null;

            // Among these items, a match is an instance named BOARDOUTLINE, a user property keyed
            // BOARDOUTLINE, or a TYPE property whose value is BOARDOUTLINE, all compared in upper
            // case. The last match wins.
            items = GetItemsByType("assembly", Body.Items());

            if (items != null)
            {
                foreach (EDMDItem item in items)
                {

                    if (item.Identifier != null)
                    {
                        // Overwritten by every item that has an identifier, so the fallback at the
                        // end uses the last such item.
                        itemId = item.Identifier.Number;
                    }

                    if (item.ItemInstance != null)
                    {
                        if (item.ItemInstance.InstanceName != null)
                        {
                            if ((item.Identifier != null) && (item.ItemInstance.InstanceName.ObjectName != "") && item.ItemInstance.InstanceName.ObjectName.ToUpper() == "BOARDOUTLINE")
                            {
                                boardInfo = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);
                            }
                        }

                        if ((item.Identifier != null) && (item.ItemInstance.UserProperty != null))
                        {
                            foreach (EDMDUserProperty prop in item.ItemInstance.UserProperty)
                            {
                                if (prop.Key.ObjectName != "")
                                {
                                    if (((prop.Key.ObjectName.ToUpper() == "BOARDOUTLINE"))
                                        ||
                                        ((prop.Key.ObjectName.ToUpper() == "TYPE") && (prop.GetValue().ToUpper() == "BOARDOUTLINE"))
                                    )
                                    {
                                        boardInfo = new EDMDMain.EDMDBoardInfo(item.Identifier.Number);

                                    }
                                }
                            } //foreach prop
                        }//usrpropemty

                    }//items instance
                }//items
            }//items not null

            if (boardInfo == null)
            {
                string boardName = Body.GetBoardNameProE();

                if (boardName != "")
                {
                    boardInfo = new EDMDMain.EDMDBoardInfo(boardName);

                }
                else
                {
                    if (itemId != "")
                    {
                        boardInfo = new EDMDMain.EDMDBoardInfo(itemId);
                    }
                }
            }

            return boardInfo;


        }

        /// <summary>
        /// Succeeds only when the header's GlobalUnitLength is non-empty and equals the id of the
        /// body's UnitLength. The units then come from that UnitLength's Fundamental string.
        /// </summary>
        private bool GetGlobalUnits(ref EDMDBase.UnitsEnum globalUnits)
        {
            string globalUnitLength = "";

            if (Header != null)
            {
                globalUnitLength = Header.GlobalUnitLength;

                if (!string.IsNullOrEmpty(globalUnitLength))
                {
                    if ((Body != null) && (Body.UnitLength != null) && (Body.UnitLength.id == globalUnitLength))
                    {
                        globalUnits = EDMDBase.UnitsFromString(Body.UnitLength.Fundamental);
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Writes the same id, ITEM_UNIT_LENGTH, into both header and body, so that GetGlobalUnits
        /// finds them matching when the data is read back.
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

        /// <summary>
        /// Global units take precedence. Otherwise the first external source whose IDX_DESIGN_UNITS
        /// value is one of the three known strings decides. An unknown value moves the search on to
        /// the next source, and Metric is the default.
        /// </summary>
        private EDMDBase.UnitsEnum GetUnits()
        {
            EDMDUserProperty Prop = null;

            EDMDBase.UnitsEnum units = EDMDBase.UnitsEnum.Metric;

            if (GetGlobalUnits(ref units))
                return units;

            if ((Body != null) && (Body.ExternalSources() != null))
            {

                foreach (EDMDExternalSource extSrc in Body.ExternalSources())
                {
                    Prop = extSrc.GetPropertyByName("IDX_DESIGN_UNITS", extSrc.UserProperty);
                    if (Prop != null)
                    {
                        switch (Prop.GetValue())
                        {
                            case "IDX_DESIGN_SUMMARY_UNITS_MM":
                                return EDMDBase.UnitsEnum.Metric;
                            case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                                return EDMDBase.UnitsEnum.Inches;
                            case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                                return EDMDBase.UnitsEnum.Mils;
                        }
                    }

                }

            }

            return EDMDBase.UnitsEnum.Metric;

        }

        /// <summary>
        /// Same lookup as GetUnits but without the global-unit check, mapping to IDF units. The MIL
        /// value becomes IDFUnitsThou, and millimetres are the default.
        /// </summary>
        private clsECADRevisions.IDFUnits GetIDFUnits()
        {
            EDMDUserProperty Prop = null;

            if ((Body != null) && (Body.ExternalSources() != null))
            {

                foreach (EDMDExternalSource extSrc in Body.ExternalSources())
                {
                    Prop = extSrc.GetPropertyByName("IDX_DESIGN_UNITS", extSrc.UserProperty);
                    if (Prop != null)
                    {
                        switch (Prop.GetValue())
                        {
                            case "IDX_DESIGN_SUMMARY_UNITS_MM":
                                return clsECADRevisions.IDFUnits.IDFUnitsMM;
                            case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                                return clsECADRevisions.IDFUnits.IDFUnitsInch;
                            case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                                return clsECADRevisions.IDFUnits.IDFUnitsThou;
                        }
                    }

                }

            }
            return clsECADRevisions.IDFUnits.IDFUnitsMM;

        }

        /// <summary>
        /// The body is built first because it fills boardId and changes through the ref parameters.
        /// When asBaseline is false, changes is then passed on to SetChanges.
        /// </summary>
        public static EDMDDataSet FromUDT(string boardName, clsRevision objRev, bool asBaseline, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes)
        {

            EDMDDataSet dataset;

            dataset = new EDMDDataSet();

            // Replaces the default header from the constructor. The post-processor version is the
            // executing assembly's version, and the creator is the current user name.
            dataset.Header = new EDMDHeader(
                                            "PCB Design",
                                            objRev.Owner.ToString(),
                                            "DS",
                                            "SOLIDWORKS",
                                            "",
                                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(),
                                            Environment.UserName,
                                            version
                                            );


            dataset.Body = EDMDDataSetBody.FromUDT(boardName, objRev, units, angUnits, asBaseline, version, scope, ref boardId, ref changes);
            // Assigned directly rather than through SetVersion, so Body.version is not touched
            // here. It must come before the baseline or change step, because both of them test it.
            dataset.Version = version;

            if (asBaseline)
            {
                dataset.SetAsBaseline();
            }
            else
            {
                dataset.SetChanges(changes);
            }

            dataset.SetGlobalUnits(units);

            return dataset;
        }

        public clsECADRevisions ToUDT(string fileName, EDMDChanges changes, ref clsECADRevisions currentVer, ref clsImportError[] objErrs, EDMDMain.EDMDBoardInfo boardInfo)
        {
            // The units must be on the body and the parent link set before Body.ToUDT converts the
            // body.
            Body.SetUnits(GetUnits());
            Body.parent = this;

            // The result is both stored in the ref parameter and returned.
            currentVer = Body.ToUDT(fileName, changes, ref currentVer, boardInfo, ref objErrs);
            return currentVer;
        }

        #endregion

    }
}
