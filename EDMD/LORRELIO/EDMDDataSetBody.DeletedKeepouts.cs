/*
 * Rebuilds keepout records for objects that an incoming change set reports as deleted, by finding
 * each deleted name in earlier revisions' board data and appending a tagged copy to an array the
 * caller owns. AddDeletedKOFromECADChangeFile walks mChanges one transaction at a time and picks
 * the changes flagged as outline deletions. It skips names already in the array, then searches
 * prior revisions from the highest index down across eleven keepout, keepin and group lists of the
 * first board. Each copy gets a delete marker, a status and a note from
 * GetChangeNoteFromHistoryRecord. For response messages it also writes the shared hasRejections
 * and revStatus fields.
 */
using System;
using System.Linq;
using cwUDTDEF;
using System.Windows.Forms;
using cwLanguage;

namespace LORRELIO
{
	public partial class EDMDDataSetBody : EDMDBase
	{
        /// <summary>
        /// koArr and koCount are updated in place, and koCount is the number of used slots. Each
        /// add resizes the array to exactly koCount. msgType must equal "Response" exactly, case
        /// included, to take the status path. Nothing is returned, and the search itself reads only
        /// prevRevs.
        /// </summary>
        private void AddDeletedKOFromECADChangeFile(ref clsECADRevisions prevRevs, ref clsKeepout[] koArr, ref int koCount, string msgType)
		{
			// With no change set or no abstract changes there is nothing to scan, so the arrays
			// are left untouched.
			if ((mChanges != null) && (mChanges.AbstractChanges != null))
			{
				foreach(EDMDTransaction t in mChanges.AbstractChanges)
				{
					// Transactions with a null Change collection are skipped rather than failing.
					if (t.Change != null)
					{
						foreach (EDMDChange c in t.Change)
						{
							// A change can carry several user properties. Once one of them leads
							// to an add, or to a name already present, the property loop ends, so
							// each change adds at most one keepout.
							foreach(EDMDUserProperty p in c.UserProperty)
							{
								// The key name is upper-cased and matched as a substring, but the
								// value must match exactly, case included.
								if (p.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2") && p.GetValue() == "IDX_OBJECT_OUTLINE")
								{
									// All three checks are needed because the deleted name is the
									// search key and NewItem.Number feeds the response status
									// below. Changes with a Sequence below 1 are ignored.
									if ((c.DeletedInstanceName != null) && (c.NewItem != null) && (c.NewItem.Sequence >= 1))
									{
										bool flg = false;
										// first loop through and check for a keepout already added
										for (int j = 0; j < koCount; j++)
										{
											// The duplicate check ignores case, so "KO_1" and
											// "ko_1" count as the same keepout.
											if (String.Compare(koArr[j].Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
											{
												flg = true;
												break;
											}
										}

										// if not already added, add to the keepout array
										if (flg == false)
										{
											// now search the existing parameter keepout sets
											for (int i = prevRevs.Revisions.Length-1; i >= 0; i--)
											{
												// Walking from the last index down means that a name
												// found in several revisions is taken from the
												// highest-indexed one. Only Boards[0] is read, so
												// every revision searched must have at least one
												// board.
												clsRevision rv = prevRevs.Revisions[i];
												// check keepouts first
												for (int j = 0; j < rv.objECAD.Boards[0].nRouteKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].RouteKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														// Growth example: with koCount 3 it becomes 4, the
														// array is resized to length 4, and the copy lands
														// at index 3.
														koCount++;
														Array.Resize(ref koArr, koCount);
														// The status, change flag and note below are written
														// on what CopyOf returns, not on the keepout held by
														// the revision.
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															// Instances[0] is assumed to exist on the copy. Its
															// status comes from the assembly item numbered by
															// the change's new item.
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if(koArr[koCount-1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															// hasRejections is set only when the item status is
															// Rejected, but revStatus becomes Rejected for every
															// match in a response.
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															// Non-response messages leave the instance with no
															// review status.
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														// The note is looked up with response left false, so
														// it comes from an initial-state history comment or
														// the change description.
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														// This break leaves the list loop, and flg then
														// cascades through the checks below to end the
														// revision loop.
														break;
													}
												}
												// Each check of this kind stops the remaining lists
												// and the revision loop once a match has been added.
												if (flg == true) break;

												// Route keepins take the same copy-and-tag steps,
												// reached only if no route keepout in this revision
												// matched.
												for (int j = 0; j < rv.objECAD.Boards[0].nRouteKeepIns; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].RouteKeepIns[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Component keepouts come next, with identical
												// handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nCompKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].CompKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Component keepins are searched only after every
												// earlier list in this revision has failed.
												for (int j = 0; j < rv.objECAD.Boards[0].nCompKeepIns; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].CompKeepIns[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Via keepouts follow, with identical handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nViaKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].ViaKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Trace keepouts follow, with identical handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nTraceKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].TraceKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Test point keepouts follow, with identical
												// handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nTestPKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].TestPKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Silk keepouts follow. This list and the later ones
												// call the helpers through this., which behaves the
												// same as the unqualified calls.
												for (int j = 0; j < rv.objECAD.Boards[0].nSilkKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].SilkKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = this.GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = this.GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Hole keepouts follow, with identical handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nHoleKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].HoleKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = this.GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = this.GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Soldermask keepouts follow, with identical
												// handling.
												for (int j = 0; j < rv.objECAD.Boards[0].nSoldermaskKeepOuts; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].SoldermaskKeepOuts[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = this.GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = this.GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;

												// Component groups are typed as clsKeepout here as
												// well, so a matching group is copied and tagged
												// exactly like a keepout.
												for (int j = 0; j < rv.objECAD.Boards[0].nCompGroups; j++)
												{
													clsKeepout ko = rv.objECAD.Boards[0].CompGroups[j];
													if (String.Compare(ko.Name, c.DeletedInstanceName.ObjectName, ignoreCase: true) == 0)
													{
														// found a match
														flg = true;
														koCount++;
														Array.Resize(ref koArr, koCount);
														koArr[koCount - 1] = ko.CopyOf();
														if (msgType == "Response")
														{
															koArr[koCount - 1].Instances[0].Status = this.GetStatusFromAssemblyItem(c.NewItem.Number);
															if (koArr[koCount - 1].Instances[0].Status == clsInstance.RevisionStatus.Rejected)
															{
																hasRejections = true;
															}
															this.revStatus = clsRevision.RevisionStatus.Rejected;
														}
														else
														{
															koArr[koCount - 1].Instances[0].Status = clsInstance.RevisionStatus.None;
														}
														koArr[koCount - 1].Instances[0].Changed = clsInstance.InstanceChanged.EDMDdelete;
														koArr[koCount - 1].Instances[0].EDMDChangeNote = this.GetChangeNoteFromHistoryRecord(c);
														break;
													}
												}
												if (flg == true) break;
											}
											// After a match this ends the property loop for the
											// change. If no revision holds the name, flg stays
											// false, nothing is added, and any later matching
											// property repeats the search.
											if (flg == true) break;
										}
										else
										{
											// The name is already in the array, so the remaining
											// properties of this change are not examined.
											break;
										}
									}
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Picks a human-readable note for a change. It returns the first non-empty history comment
		/// whose transaction state fits the mode, or the change description when none fits.
		/// </summary>
		private string GetChangeNoteFromHistoryRecord(EDMDChange chg, bool response = false)
		{
			EDMDHistoryRecord[] hs = null;

			// A null history array falls straight through to the description.
			hs = chg.GetHistoryRecords();
			if (hs != null)
            {
				foreach(EDMDHistoryRecord h in hs)
                {
					// Blank or null comments never qualify, whatever their state.
					if (String.IsNullOrEmpty(h.Comments) == false)
					{
						if(response == true)
						{
							// In response mode the first non-initial record wins, and otherwise
							// the first initial record wins. Example: for records (INITIAL, ""),
							// (UPDATE, "x"), (INITIAL, "y"), response mode returns "x" and the
							// default returns "y".
							if(h.TransactionState != "ICMIDX_TRANSACTION_STATE_INITIAL")
							{
								return h.Comments;
							}
						}
						else if(h.TransactionState == "ICMIDX_TRANSACTION_STATE_INITIAL")
						{
							return h.Comments;
						}
					}
				}
            }

			// if no valid values found, return the change description
			return chg.Description;
		}
	}
}
