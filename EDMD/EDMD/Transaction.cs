using System;
using System.Xml.Serialization;


namespace EDMD
{
    /// <summary>
    /// A Transaction can conatin the remote query and also the control script.
    /// </summary>
    /// <remarks>
    /// <code>[System.Xml.Serialization.XmlInclude(typeof(EDMDAbstractChange))]</code>
    /// is placed on <code>class EDMDTransaction</code> in order to be able to deserialize
    /// abstract change elements given by an <code>xsi:type</code>.
    /// </remarks>
    [System.Xml.Serialization.XmlInclude(typeof(EDMDAbstractChange))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDTransaction : EDMDBase
    {
        #region needed by Mapper
        [XmlAttribute]
        public string id;          // required attribute according to the XSD
        [EDMDElement("foundation")]
        public string Name;
        [EDMDElement("foundation")]
        public string Description;
        [EDMDElement("computational")]
        public string Actor;

        [EDMDElement("Change", "computational")]
        public EDMDChange[] Change;
        #endregion needed by Mapper

        /// <summary>
        /// Returns the record from the first change that reports one; later changes are not asked.
        /// Returns null when nothing is found.
        /// </summary>
        public EDMDHistoryRecord GetLatestHistoryRecord()
        {
            EDMDHistoryRecord h;
            if (Change != null)
            {
                foreach (EDMDChange c in Change)
                    if (c.GetLatestHistoryRecord(out h))
                        return h;
            }
            return null;
        }

        public bool GetInfo(out string login, out DateTime tStamp)
        {
            string[] seps;
            string ts = "";
            tStamp = DateTime.MinValue;
            login = "";

            if (string.IsNullOrEmpty(Name) == false)
            {
                //split the name: "usr 08/15/1990 15:30:05"
                seps = Name.Split(new string[] { "::" }, StringSplitOptions.None);
                // No "::" in the name: the last two space-separated words (three when an AM/PM
                // marker follows the time) form the timestamp and
                // every word before them joins the login. For example, "jo ann 08/15/1990 15:30:05
                // PM" gives login "jo ann" and timestamp "08/15/1990 15:30:05 PM".
                if (seps.Length == 1)
                {
                    // Splitting on single spaces means two spaces in a row produce empty words,
                    // and those shift which words end up in the timestamp.
                    seps = Name.Split(" ".ToCharArray());
                    int n = seps[seps.Length - 1].Contains(":") ? 2 : 3;
                    if (seps.Length >= n)
                    {
                        ts = seps[seps.Length - n];
                        for (int k = seps.Length - n + 1; k < seps.Length; k++)
                            ts += " " + seps[k];

                        for (int i = 0; i < seps.Length - n; i++)
                        {
                            if (string.IsNullOrEmpty(login) == false)
                                login += " ";
                            login += seps[i];
                        }
                    }
                }
                else if (seps.Length == 2)
                {
                    login = seps[0];
                    ts = seps[1];
                }
            }

            // Succeeds only when the collected text parses as a date under the current culture.
            // When Name is empty, or has no "::" and fewer space-separated words than the timestamp needs, ts
            // stays empty, parsing fails, and tStamp comes back as DateTime.MinValue.
            return DateTime.TryParse(ts, out tStamp);
        }

        /// <summary>
        /// Returns the (hopfeully) only change in the transaction.
        /// </summary>
        /// <returns>The first change of the transaction.</returns>
        public EDMDChange GetFirstChange()
        {
            // Throws when Change is an empty array, because Change[0] does not exist. Any entries
            // after the first are ignored.
            if (Change != null)
                return Change[0];
            else
                return null;
        }

        /// <summary>
        /// Returns the first part of the of the transaction id.
        /// </summary>
        /// <remarks>
        /// For a WA version transaction the id contains: 
        /// <code>&lt;prefix Id&gt; + "::" + &lt;Item Id implicit in the Amendment&gt;</code>
        /// Under this condition this method returns the prefix.
        /// </remarks>
        /// <returns>The first part of the transaction id. "[NOPREFIX]" if the id has no prefix.</returns>
        public string GetIdPrefix()
        {
            // id must not be null, because Contains would throw. Only the first "::" counts, so
            // "a::b::c" gives the prefix "a".
            if (id != ""  && id.Contains("::"))
                return id.Substring(0, id.IndexOf("::"));

            return "[NOPREFIX]";
        }

        /// <summary>
        /// Reads only the first change, and checks NewItem first, then DeletedInstanceName, then
        /// PredecessorItem. Returns "" when there are no changes or none of the three is set.
        /// </summary>
        public string GetChangeNumber()
        {
            if (Change != null)
            {
                // This carries the same empty-array risk as GetFirstChange.
                if (GetFirstChange().NewItem != null)
                    return GetFirstChange().NewItem.Number;
                else if (GetFirstChange().DeletedInstanceName != null)
                    return GetFirstChange().DeletedInstanceName.ObjectName;
                else if (GetFirstChange().PredecessorItem != null)
                    return GetFirstChange().PredecessorItem.Number;
            }
            return "";
        }

        public void SetIdentifier(EDMDIdentifier identifier)
        {
            this.identifier = identifier;
        }

        protected EDMDIdentifier identifier;
      
        #region Constructors

        public EDMDTransaction()
        {
        }

        public EDMDTransaction(string id, string desc, string name, string actor, EDMDIdentifier identifier)
        {
            this.id = id;
            Description = desc;
            Name = name;
            Actor = actor;
            // A constructed transaction always starts with exactly one change, and that change
            // carries the same actor as the transaction.
            Change = new EDMDChange[] { new EDMDChange() };
            Change[0].Actor = actor;
            this.identifier = identifier;
        }
        #endregion
    }

    /// <summary>
    /// A AbstractChange is a transaction represented as atomic update.
    /// </summary>
    /// <remarks>
    /// 
    /// The XSO-schema says this about AbstractSchema:
    /// 
    /// An "abstract change" is something the user actually accomplishes.
    /// One or more "backdoors", if you will, but an atomic - "useful" change are there to:
    /// 
    /// - <ChangeOfClassification>..</ChangeOfClassification>    
    /// - <ComponentDeletion>..</ComponentDeletion>    
    /// - <ComponentEdit>..</ComponentEdit>
    /// - <ComponentInsertion>..</ComponentInsertion>    
    /// - <Container>..</Container> A <Container> contains other <AbstractChange>s   
    /// - <ContainerCreation>..</ContainerCreation>    
    /// - <InformationUpdate>..</InformationUpdate>    
    /// - <IntactComponentMove>..</IntactComponentMove>    
    /// - <ItemCreation>..</ItemCreation>    
    /// - <ItemDeletion>..</ItemDeletion>    
    /// - <ItemEdit>..</ItemEdit>    
    /// - <ItemModification>..</ItemModification>    
    /// - <StateChange>..</StateChange>    
    /// </remarks>
    [EDMDType("computational", "EDMDTransaction")]
    public class EDMDAbstractChange : EDMDTransaction
    {
        #region Constructors
        public EDMDAbstractChange()
        {
        }

        public EDMDAbstractChange(string id, string desc, string name, string actor, EDMDIdentifier identifier)
        {
            this.id = id;
            Description = desc;
            Name = name;
            Actor = actor;
            Change = new EDMDChange[] { new EDMDChange() };
            Change[0].Actor = actor;
            this.identifier = identifier;
        }
        #endregion

        /// <summary>
        /// The actor is copied into each change here, but changes added later do not pick it up.
        /// </summary>
        public void SetActor(string actor)
        {
            Actor = actor;
            if (Change != null)
            {
                foreach (EDMDChange chg in Change)
                    chg.Actor = actor;
            }
        }

        /// <summary>
        /// An explicit Description takes precedence. Otherwise the non-empty history comments of
        /// every change are joined, one per line. Returns "" when there are none.
        /// </summary>
        public string GetDescription()
        {
            string res = "";

            if (string.IsNullOrEmpty(Description) == false)
                return Description;

            if (Change != null)
            {
                foreach (EDMDChange chg in Change)
                {
                    if (string.IsNullOrEmpty(chg.GetHistoryComments()) == false)
                    {
                        if (string.IsNullOrEmpty(res) == false)
                            res += Environment.NewLine;
                        res += chg.GetHistoryComments();
                    }
                }
            }
            return res;
        }

        /// <summary>
        /// Writes into each change's history comments as well, so GetDescription gives the same
        /// text even after Description is cleared.
        /// </summary>
        public void SetDescription(string description)
        {
            Description = description;
            if (Change != null)
            {
                foreach (EDMDChange chg in Change)
                    chg.SetHistoryComments(description);
            }
        }

        public void SetScope(string scope)
        {
            if (Change != null)
            {
                foreach (EDMDChange chg in Change)
                    chg.SetScope(scope);
            }
        }

        /// <summary>
        /// Checks if the abstract change contains the given identifier.
        /// </summary>
        /// <param name="ident">Identifier to find.</param>
        /// <returns>True on success. False otherwise.</returns>
        public bool HasIdentifier(EDMDIdentifier ident)
        {
            // ident must not be null. The stored identifier is matched first, then the number
            // fields of the first change only.
            if (identifier != null && identifier.Number == ident.Number)
                return true;

            if (Change != null)
            {
                EDMDChange change = GetFirstChange();

                if (change.PredecessorItem != null && change.PredecessorItem.Number == ident.Number)
                    return true;

                if (change.NewItem != null && change.NewItem.Number == ident.Number)
                    return true;

                // A deleted instance is matched by its object name, not by an item number.
                if (change.DeletedInstanceName != null && change.DeletedInstanceName.ObjectName == ident.Number)
                	return true;
        	}

            return false;        
        }
 }
}
