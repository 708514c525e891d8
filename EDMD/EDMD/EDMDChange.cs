/*
 * Models one change inside a transaction exchange and keeps its bookkeeping as user properties on
 * the object itself: a transaction id, a type, two subtypes, and an IDX_HISTORY property holding a
 * list of history records. SetProperties rebuilds those properties from scratch and then calls
 * SetHistoryRecord. As a result, the stored history is the caller's previous records plus one new
 * record stamped with the current user and time. Readers get the history back through
 * GetAnyPropertyByName and parse each record's date text. They try a fixed day-name format under
 * several cultures and, when the GMT option is on, an ISO-like form with a time-zone suffix.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using cwOPTDEF;
using System.Xml.Serialization;

namespace EDMD
{
    /// <summary>
    /// One change of a transaction: the item added (NewItem), the item it replaces (PredecessorItem) or
    /// the instance deleted (DeletedInstanceName), with the transaction id, type and history kept as
    /// user properties (IDX_TRANSACTION_*, IDX_HISTORY).
    /// </summary>
    [System.Xml.Serialization.XmlInclude(typeof(Change))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDChange : EDMDExtensibleObject
    {

        /// <summary>
        /// Cultures tried in this order by GetTickCountByCultures when a history date matches no
        /// other pattern. The first culture that parses wins, and the failure from the last entry
        /// is rethrown, so adding or moving entries changes which dates parse.
        /// </summary>
        private static readonly string[] FallbackCultureNames = new string[]
        {
            "en-US", "ja-JP", "zh-CN", "zh-Hant", "de-DE", "fr-FR", "it-IT", "ko-KR",
            "ru-RU", "es-ES", "pl-PL", "pt-PT", "pt-BR", "cs-CZ", "tr-TR"
        };

        [EDMDElement("computational")]
        public string Actor;

        /// <summary>
        /// The added item. GetItemId and GetRefDes use it only when DeletedInstanceName is null.
        /// </summary>
        [EDMDElement("computational")]
        public EDMDIdentifier NewItem;

        [EDMDElement("computational")]
        public EDMDIdentifier PredecessorItem;

        /// <summary>
        /// When set, this change is a deletion. SetProperties clears it again for board changes
        /// after choosing the delete subtype.
        /// </summary>
        [EDMDElement("computational")]
        public EDMDName DeletedInstanceName;

        /* Get item that has been modified */
        public string GetItemId()
        {
            // At least one of DeletedInstanceName, NewItem or PredecessorItem is expected to be
            // set, because item is dereferenced below without a null check.
            EDMDIdentifier item = null;

            string changeNumber = "";
            if (DeletedInstanceName != null)
            {
                // A deleted instance has only a name, so a throwaway identifier is built with that
                // name as both number and object name.
                item = new EDMDIdentifier();
                item.Number = DeletedInstanceName.ObjectName;
                item.ObjectName = DeletedInstanceName.ObjectName;
            }
            else if (NewItem != null)
            {
                item = NewItem;
            }
            else
                item = PredecessorItem;

            // The identifier number is preferred, and the object name is used when the number is
            // null or empty.
            changeNumber = item.Number;
            if (string.IsNullOrEmpty(changeNumber))
            {
                changeNumber = item.ObjectName;
            }
            return changeNumber;
        }


        /// <summary>
        /// Scans every record and keeps the one whose parsed date is strictly latest. Records with
        /// equal times keep the earlier one in list order. Returns false and a null record when
        /// there is no history or no date parses.
        /// </summary>
        public bool GetLatestHistoryRecord(out EDMDHistoryRecord hRec)
        {
            // The fixed pattern uses English day and month abbreviations, so it is parsed under
            // en-US regardless of the machine culture.
            CultureInfo enCulture = new CultureInfo("en-US");
            bool retVal = false;
            //History
            EDMDUserAnyProperty hProp = GetAnyPropertyByName("IDX_HISTORY", UserProperty);

            DateTime prevTime = DateTime.MinValue;
            DateTime timeVal = DateTime.MinValue;
            hRec = null;
            if (hProp != null)
            {
                EDMDHistory h = hProp.GetValueAsEDMDHistory();
                if (h != null && h.HistoryRecords != null)
                {

                    foreach (EDMDHistoryRecord tRec in h.HistoryRecords)
                    {
                        if (!string.IsNullOrEmpty(tRec.Date))
                        {
                            if (cwOPTDEF.clsOptions.Instance.UseGMTDateFormat)
                            {
                                try
                                {
                                    // GMT mode expects a year-month-day form with an optional zone
                                    // suffix. If that throws, the day-name pattern is tried
                                    // instead.
                                    timeVal = GetDateTimeByNewMethod(tRec.Date);
                                    retVal = true;
                                }
                                catch
                                {
                                    retVal = DateTime.TryParseExact(tRec.Date, "ddd MMM dd HH:mm:ss yyyy", enCulture, DateTimeStyles.None, out timeVal);
                                }
                            }
                            else
                            {
                                retVal = DateTime.TryParseExact(tRec.Date, "ddd MMM dd HH:mm:ss yyyy", enCulture, DateTimeStyles.None, out timeVal);
                                if (!retVal && clsOptions.Instance.NewIDX3ECADPARTNER=="CADENCE")
                                {
                                    // This partner's variant pads a one-digit day with a space
                                    // instead of a zero, which is why the pattern has two spaces
                                    // and a single d.
                                    retVal = DateTime.TryParseExact(tRec.Date, "ddd MMM  d HH:mm:ss yyyy", enCulture, DateTimeStyles.None, out timeVal);
                                }
                            }
                        }

                        // prevTime starts at DateTime.MinValue, so the first successfully parsed
                        // record is always taken.
                        if (retVal && timeVal > prevTime)
                        {
                            prevTime = timeVal;
                            hRec = tRec;
                        }
                    }
                }
            }
            return hRec != null;
        }

        public string GetRefDes()
        {
            EDMDIdentifier ident = null;
            if (DeletedInstanceName != null)
            {
                ident = new EDMDIdentifier();
                ident.Number = DeletedInstanceName.ObjectName;
                ident.ObjectName = DeletedInstanceName.ObjectName;
            }
            else if (NewItem != null)
            {
                ident = NewItem;
            }
            else
                ident = PredecessorItem;

            // Uses the same deleted, new, predecessor selection as GetItemId. The result is ""
            // when no identifier exists or it has no REFDES property.
            if (ident != null)
                return GetPropertyValueByName("REFDES", ident.UserProperty);
            return "";
        }
        public EDMDChange()
        {

        }

        public string GetTransactionId()
        {
            return GetPropertyValueByName("IDX_TRANSACTION_ID", this.UserProperty);
        }

        /// <summary>
        /// Rewrites all of this change's user properties. UserProperty is cleared first, so any
        /// earlier transaction or history property is dropped, and the history is rebuilt only from
        /// previousRecords plus one new record.
        /// </summary>
        public void SetProperties(string transactionId, string scope, string toolName, string toolRevision, string comments, EDMDTransactionTypeEnum subtype2, EDMDTransactionStateEnum state, EDMDHistoryRecord[] previousRecords,
            cwUDTDEF.clsBaseComponent.ComponentType objEntityType = default(cwUDTDEF.clsBaseComponent.ComponentType), bool isNewInstance = false)
        {
            // The transaction type is always CHANGE. Only the two subtypes vary with the change's
            // content.
            EDMDChange.EDMDTransactionTypeEnum transactionType = EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_CHANGE;
            EDMDChange.EDMDTransactionTypeEnum subType = EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_MODIFY;

            UserProperty = null;
            if (transactionId == "")
            {
                // Generated ids come from the clock's tick count. The short pause keeps two
                // back-to-back calls from reading the same tick and producing the same id.
                System.Threading.Thread.Sleep(10);
                transactionId = "SWX_" + DateTime.Now.Ticks.ToString();
            }
            // An id already set on the object is kept, and that id rather than transactionId is
            // what IDX_TRANSACTION_ID records.
            if (id == "" || id == null)
                id = transactionId;

            // Subtype 1 follows the fields: a deleted instance gives DELETE, a predecessor without
            // isNewInstance gives MODIFY, and anything else gives ADD.
            if (DeletedInstanceName != null)
            {
                subType = EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_DELETE;
                if (objEntityType == cwUDTDEF.clsBaseComponent.ComponentType.BOARD)
                    DeletedInstanceName = null;
            }
            else if (PredecessorItem != null && !isNewInstance)
                subType = EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_MODIFY;
            else
                subType = EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_ADD;

            // An ADD request for a component or sub-function is recorded with subtype 2 set to
            // IDX_OBJECT_COMPONENT. Other entity types keep the subtype2 they were given.
            if (subtype2 == EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_ADD)
            {
                if (objEntityType == cwUDTDEF.clsBaseComponent.ComponentType.Component || objEntityType == cwUDTDEF.clsBaseComponent.ComponentType.SubFunction)
                {
                    subType = EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_ADD;
                    subtype2 = EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT;
                }
            }
            // Properties are appended in a fixed order: ID, TYPE, SUBTYPE1, SUBTYPE2, then
            // IDX_HISTORY from SetHistoryRecord.
            Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_ID"), id), "", false);

            Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_TYPE"), EDMDTransactionType.FromEnum(transactionType)), "", false);
            Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE1"), EDMDTransactionType.FromEnum(subType)), "", false);
            Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE2"), EDMDTransactionType.FromEnum(subtype2)), "", false);
            this.SetHistoryRecord(state, scope, toolName, toolRevision, comments, previousRecords);

        }

        /// <summary>
        /// Returns the stored records in list order, or null when there is no IDX_HISTORY property
        /// or its value is not a history.
        /// </summary>
        public EDMDHistoryRecord[] GetHistoryRecords()
        {
            EDMDUserAnyProperty histRecords = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            if (histRecords != null)
            {
                EDMDHistory history = histRecords.GetValueAsEDMDHistory();
                if (history != null)
                {
                    return history.HistoryRecords;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first non-empty comment in list order, not the newest one. Returns "" when
        /// none has text.
        /// </summary>
        public string GetHistoryComments()
        {
            EDMDUserAnyProperty histRecords = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            if (histRecords != null)
            {
                EDMDHistory history = histRecords.GetValueAsEDMDHistory();
                if (history != null)
                {
                    if (history.HistoryRecords != null)
                    {
                        foreach (EDMDHistoryRecord rec in history.HistoryRecords)
                        {
                            if (!string.IsNullOrEmpty(rec.Comments))
                            {
                                return rec.Comments;
                            }
                        }
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Overwrites the comment on the last record in the list, which is where SetHistoryRecord
        /// appends. The history is then written back with SetValue, so the change reaches the
        /// stored property value.
        /// </summary>
        public void SetHistoryComments(string comments)
        {
            EDMDUserAnyProperty histRecords = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            IFormatProvider culture = CultureInfo.InvariantCulture;

            if (histRecords != null)
            {
                EDMDHistory history = histRecords.GetValueAsEDMDHistory();
                if (history != null)
                {
                    if (history.HistoryRecords != null)
                    {
                        history.HistoryRecords[history.HistoryRecords.Length - 1].Comments = comments;
                    }
                }
                histRecords.SetValue(history);
            }
        }

        /// <summary>
        /// Looks up the record whose index equals the argument when index is positive. With zero or
        /// a negative index, it takes the first record in the list. Returns that record's date as
        /// ticks, or 0 when nothing matches.
        /// </summary>
        public long GetVersionFromHistory(Int32 index)
        {

            EDMDUserAnyProperty histRecords = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            IFormatProvider culture = CultureInfo.InvariantCulture;

            if (histRecords != null)
            {
                EDMDHistory history = histRecords.GetValueAsEDMDHistory();
                if (history != null)
                {
                    if (history.HistoryRecords != null)
                    {
                        foreach (EDMDHistoryRecord rec in history.HistoryRecords)
                        {
                            if (index > 0)
                            {
                                if (rec.index == index)
                                {
                                    return GetTickCountFromDateTime(rec.Date);
                                }
                            }
                            else
                            {
                                return GetTickCountFromDateTime(rec.Date);
                            }
                        }
                    }
                }
            }
            return 0;
        }
        /// <summary>
        /// Tries several parses in turn: the fixed pattern under the invariant culture, then the
        /// GMT form or the current culture, then the space-padded day for the CADENCE partner. Any
        /// failure along that chain falls through to the culture list. A date that none of them
        /// accept throws to the caller.
        /// </summary>
        private long GetTickCountFromDateTime(string Date)
        {
            long ticks = 0;

            IFormatProvider culture = CultureInfo.InvariantCulture;
            try
            {
                try
                {
                    ticks = DateTime.ParseExact(Date, "ddd MMM dd HH:mm:ss yyyy", culture).Ticks;
                }
                catch
                {
                    try
                    {
                        if (cwOPTDEF.clsOptions.Instance.UseGMTDateFormat )
                        {
                            ticks = GetTickCountByNewMethod(Date);
                        }
                        else
                        {
                            ticks = DateTime.ParseExact(Date, "ddd MMM dd HH:mm:ss yyyy", System.Globalization.CultureInfo.CurrentCulture).Ticks;
                        }
                    }
                    catch
                    {
                        if (clsOptions.Instance.NewIDX3ECADPARTNER=="CADENCE")
                        {
                            ticks = DateTime.ParseExact(Date, "ddd MMM  d HH:mm:ss yyyy", System.Globalization.CultureInfo.CurrentCulture).Ticks;
                        }
                        else
                        {
                            // This throw only sends control to the outer catch, so the culture
                            // list is tried for non-CADENCE partners as well.
                            throw new Exception();
                        }
                    }
                }
            }
            catch
            {
                ticks = GetTickCountByCultures(Date);
            }
            return ticks;
        }

        private long GetTickCountByCultures(string Date)
        {
            // The loop has no bound check of its own. It ends by returning on the first successful
            // parse or by rethrowing at the last culture in the list.
            for (int i = 0; ; i++)
            {
                try
                {
                    return DateTime.ParseExact(Date, "ddd MMM dd HH:mm:ss yyyy", System.Globalization.CultureInfo.GetCultureInfo(FallbackCultureNames[i])).Ticks;
                }
                catch
                {
                    if (i == FallbackCultureNames.Length - 1)
                        throw;
                }
            }
        }

        private long GetTickCountByNewMethod(string Date)
        {
            return GetDateTimeByNewMethod(Date).Ticks;
        }
        /// <summary>
        /// Parses a year-month-day time with an optional numeric zone suffix. The zone separator is
        /// the last '+', or the last '-' when it comes after the first colon, so the hyphens in the
        /// date part are not taken as a zone sign.
        /// </summary>
        private DateTime GetDateTimeByNewMethod(string Date)
        {

            string sDate, sTZ;
            int index = -1;
            bool isPlusSign = false;
            if (Date.Contains("+"))
            {
                index = Date.LastIndexOf("+");
                isPlusSign = true;
            }
            else if (Date.LastIndexOf("-") > Date.IndexOf(':'))
            {
                index = Date.LastIndexOf("-");
            }
            sDate = index < 0 ? Date : Date.Substring(0, index);
            sTZ = index < 0 ? "" : Date.Substring(index + 1);
            
            // A 'T' between date and time becomes a space, so ISO text with a 'T' and text with a
            // space both fit the same pattern.
            sDate = sDate.Replace('T', ' ');
            DateTime dt = DateTime.Now;
            try
            {
                dt = DateTime.ParseExact(sDate, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture);

            }
            catch
            {
                // The second attempt accepts a one-digit hour.
                dt = DateTime.ParseExact(sDate, "yyyy-MM-dd H:mm:ss", System.Globalization.CultureInfo.CurrentCulture);
            }
            TimeSpan offset = TimeSpan.Zero;
            if (index >= 0)
            try
            {
                // A minutes part longer than two digits or above 59 is read as a count of minutes
                // and divided by 60. For example, "7:300" becomes 300 / 60 = 5, giving "7:5".
                if (-1 != sTZ.IndexOf(':'))
                {
                    string minPart = sTZ.Substring(sTZ.IndexOf(':') + 1);
                    //analysis if it is "07:05" or"7:300"
                    int i = 0;
                    Int32.TryParse(minPart, out i);
                    if (minPart.Length > 2 || i > 59)
                    {
                        i = i / 60;
                        sTZ = sTZ.Substring(0, sTZ.IndexOf(':')) + ":" + i.ToString();
                    }
                }

                offset = TimeSpan.ParseExact(sTZ, @"h\:mm", System.Globalization.CultureInfo.CurrentCulture);

            }
            catch
            {
                // A zone that cannot be parsed shows a message box and leaves the offset at zero.
                // The date itself is still returned.
                MessageBox.Show("Date format error");
            }
            // A '+' zone adds the offset to the parsed time and a '-' zone subtracts it. For
            // example, a suffix of +5:30 adds five and a half hours. With no suffix the offset is
            // zero.
            if (isPlusSign)
            {
                dt = dt + offset;
            }
            else
            {
                dt = dt - offset;
            }
            return  dt;
        }

        public void SetHistoryRecord(EDMDTransactionStateEnum state, string scope, string toolName, string toolRevision, string comments, EDMDHistoryRecord[] histRecords)
        {
            // New records are numbered from 1, one past the count of previous records. For
            // example, two previous records give index 3.
            int index = 1;
            EDMDUserAnyProperty histRecord = GetAnyPropertyByName("IDX_HISTORY", UserProperty);
            // Empty tool name and revision are filled in with a fixed tool name and the running
            // application's product version.
            if (toolName == "")
            {
                toolName = "SolidWorks";
            }
            if (toolRevision == "")
            {
                toolRevision = Application.ProductVersion;
            }
            if (histRecords != null)
            {
                index = histRecords.Length + 1;
            }

            // The timestamp is written under the invariant culture in the same day-name pattern
            // that the readers above try first.
            EDMDHistoryRecord newRec = new EDMDHistoryRecord(index, Environment.UserName, DateTime.Now.ToString(@"ddd MMM dd HH:mm:ss yyyy", CultureInfo.InvariantCulture), toolName, toolRevision,
                                                   EDMDTransactionState.FromEnum(state));

            Common.AddItem<EDMDHistoryRecord>(ref histRecords, newRec, "", false);

            // When SetProperties has just cleared UserProperty, this branch is the one taken. A
            // fresh IDX_HISTORY is then built from the previous records plus the new one.
            if (histRecord == null)
            {
                //empty property
                EDMDHistory newHist = new EDMDHistory(histRecords);
                histRecord = new EDMDUserAnyProperty(false, false, new EDMDName(scope, "IDX_HISTORY"), newHist);
                Common.AddItem<EDMDUserProperty>(ref this.UserProperty, histRecord, "", false);
            }
            else
            {
                if (histRecord.Value == null)
                {
                    //empty property
                    EDMDHistory newHist = new EDMDHistory(histRecords);
                    histRecord.SetValue(newHist);
                }
                else
                {

                    // When a history is already stored, only the new record is appended to it, and
                    // histRecords is not used. The new record's index becomes whatever AddItem
                    // returns.
                    EDMDHistory h = histRecord.GetValueAsEDMDHistory();
                    if (h == null)
                    {
                        h = new EDMDHistory(histRecords);
                    }
                    else
                    {
                        newRec.index = Common.AddItem<EDMDHistoryRecord>(ref h.HistoryRecords, newRec, "", false);
                    }
                    histRecord.SetValue(h);
                }
            }
        }

        /// <summary>
        /// Copies the scope onto each referenced identifier or name that is present. The
        /// transaction properties keep the scope they were created with.
        /// </summary>
        public void SetScope(string scope)
        {
            if (NewItem != null)
                NewItem.SystemScope = scope;
            if (PredecessorItem != null)
                PredecessorItem.SystemScope = scope;
            if (DeletedInstanceName != null)
                DeletedInstanceName.SystemScope = scope;
        }

        public enum EDMDTransactionTypeEnum
        {
            IDX_TRANSACTION_TYPE_CHANGE,
            IDX_TRANSACTION_TYPE_MODIFY,
            IDX_TRANSACTION_TYPE_DELETE,
            IDX_TRANSACTION_TYPE_ADD,
            IDX_OBJECT_COMPONENT,
            IDX_OBJECT_OUTLINE,
            IDX_OBJECT_HOLE,
            IDX_OBJECT_BOARD,
        }
        public class EDMDTransactionType
        {
            public const string IDX_TRANSACTION_TYPE_CHANGE = "IDX_TRANSACTION_TYPE_CHANGE";
            public const string IDX_TRANSACTION_TYPE_MODIFY = "IDX_TRANSACTION_TYPE_MODIFY";
            public const string IDX_TRANSACTION_TYPE_DELETE = "IDX_TRANSACTION_TYPE_DELETE";
            public const string IDX_TRANSACTION_TYPE_ADD = "IDX_TRANSACTION_TYPE_ADD";
            public const string IDX_OBJECT_COMPONENT = "IDX_OBJECT_COMPONENT";
            public const string IDX_OBJECT_OUTLINE = "IDX_OBJECT_OUTLINE";
            public const string IDX_OBJECT_HOLE = "IDX_OBJECT_HOLE";
            public const string IDX_OBJECT_BOARD = "IDX_OBJECT_BOARD";


            /// <summary>
            /// Matching ignores case. "KEEPOUT" maps to the outline object type, and an empty or
            /// unrecognised geometry type counts as a component.
            /// </summary>
            public static EDMDTransactionTypeEnum FromGeometryType(string geometryType)
            {
                if (geometryType == "")
                {
                    return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT;
                }

                switch (geometryType.ToUpper())
                {
                    case "BOARD":
                        return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD;
                    case "HOLE":
                        return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_HOLE;
                    case "KEEPOUT":
                        return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_OUTLINE;
                    case "COMPONENT":
                        return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT;
                    default:
                        return EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT;
                }
            }

            /// <summary>
            /// Each defined value maps to the constant of the same name. A value outside the enum
            /// gives "".
            /// </summary>
            public static string FromEnum(EDMDTransactionTypeEnum type)
            {
                switch (type)
                {
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT:
                        return IDX_OBJECT_COMPONENT;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_HOLE:
                        return IDX_OBJECT_HOLE;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_OUTLINE:
                        return IDX_OBJECT_OUTLINE;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD:
                        return IDX_OBJECT_BOARD;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_CHANGE:
                        return IDX_TRANSACTION_TYPE_CHANGE;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_ADD:
                        return IDX_TRANSACTION_TYPE_ADD;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_MODIFY:
                        return IDX_TRANSACTION_TYPE_MODIFY;
                    case EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_DELETE:
                        return IDX_TRANSACTION_TYPE_DELETE;
                    default:
                        return "";
                }
            }
        }

        public enum EDMDTransactionStateEnum
        {
            Baseline,
            Reject,
            Accept
        }
        public class EDMDTransactionState
        {
            /// <summary>
            /// The Baseline state is written as the INITIAL state string, so enum and string names
            /// differ here.
            /// </summary>
            public const string Baseline = "ICMIDX_TRANSACTION_STATE_INITIAL";
            public const string Reject = "ICMIDX_TRANSACTION_STATE_REJECT";
            public const string Accept = "ICMIDX_TRANSACTION_STATE_ACCEPT";

            /// <summary>
            /// Any value outside the three defined states is written as the baseline state.
            /// </summary>
            public static string FromEnum(EDMDTransactionStateEnum state)
            {
                switch (state)
                {
                    case EDMDChange.EDMDTransactionStateEnum.Baseline:
                        return EDMDChange.EDMDTransactionState.Baseline;
                    case EDMDChange.EDMDTransactionStateEnum.Reject:
                        return EDMDChange.EDMDTransactionState.Reject;
                    case EDMDChange.EDMDTransactionStateEnum.Accept:
                        return EDMDChange.EDMDTransactionState.Accept;
                    default:
                        return EDMDChange.EDMDTransactionState.Baseline;
                }
            }
        }
    }




    /// <summary>
    /// Concrete type registered under the computational schema. The XmlInclude on EDMDChange lets
    /// the serializer accept and emit it wherever an EDMDChange is declared.
    /// </summary>
    [EDMDType("computational", "EDMDChange")]
    public class Change : EDMDChange
    {

        public Change()
        {
        }

    }
}
