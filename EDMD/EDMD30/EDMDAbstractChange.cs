/*
 * Holds a transaction whose change entries are kept in step with its own actor, description and
 * scope. The setters copy each value into every entry when the array exists. Reading the
 * description falls back to the entries' history comments. Identifier matching checks the
 * transaction's own identifier first, then the entry that GetFirstChange returns.
 */
using System;
using System.Xml.Schema;
using System.Reflection.Emit;

using EDMD.UDT;

namespace EDMD30
{
	[EDMDType("computational" , "EDMDTransaction")]
	public class EDMDAbstractChange: EDMDTransaction
	{
	
		public EDMDAbstractChange()
		{

		}

		/// <summary>
		/// Creates exactly one change entry, which carries the same actor as the transaction.
		/// </summary>
		public EDMDAbstractChange(string id, string desc,
			string name,string actor,EDMDIdentifier identifier)
		{
			this.id=id;
			Description=desc;
			Name=name;
			Actor=actor;

			Change=new EDMDChange[1];
			Change[0]=new EDMDChange();
			Change[0].Actor=actor;
			this.identifier=identifier;
			
		}

		public void SetActor(String actor)
		{
			Actor=actor;
			if (Change!=null)
			{
				foreach (EDMDChange change in Change)
				{
					change.Actor=actor;
				}
			}
		}
		public String GetDescription()
		{
			String returnText="" ;
			if (!string.IsNullOrEmpty(Description))
			{
				return Description;
			}
			// This fallback runs only when Description is null or empty. Non-empty comments are
			// joined by newlines, so "a" and "b" give "a", newline, "b". With no comments the
			// result is an empty string.
			if (Change!=null)
			{
				foreach (EDMDChange change in Change)
				{
					if (!string.IsNullOrEmpty(change.GetHistoryComments()))
					{
						if (!string.IsNullOrEmpty(returnText))
						{
							returnText+=System.Environment.NewLine;
						}
						returnText=returnText+change.GetHistoryComments();						
					}
				}
			}
			return returnText;
		}
		public void SetDescription(String description)
		{
			Description=description;
			if (Change!=null)
			{
				foreach (EDMDChange change in Change)
				{
					change.SetHistoryComments(description);
				}
			}

		}
		public void SetScope(String scope)
		{
			if (Change!=null)
			{
				foreach (EDMDChange change in Change)
				{
					change.SetScope(scope);
				}
			}
		}

		/// <summary>
		/// ident must not be null, because its Number is read before any check.
		/// </summary>
		public bool HasIdentifier(EDMDIdentifier ident)
		{			
			if (identifier!=null)
			{
				if (identifier.Number==ident.Number)
				{
					return true;
				}
			}			
			if (Change!=null)
			{
				if (GetFirstChange().PredecessorItem!=null)
				{
					if (GetFirstChange().PredecessorItem.Number==ident.Number)
					{
						return true;
					}
				}
				if (GetFirstChange().NewItem!=null)
				{
					if (GetFirstChange().NewItem.Number==ident.Number)
					{
						return true;
					}
				}				
				// A deleted instance matches when its ObjectName equals the identifier's number.
				if (GetFirstChange().DeletedInstanceName!=null)
				{
					if (GetFirstChange().DeletedInstanceName.ObjectName==ident.Number)
					{
						return true;
					}
				}
			}
			return false;
		}
	}	
}
