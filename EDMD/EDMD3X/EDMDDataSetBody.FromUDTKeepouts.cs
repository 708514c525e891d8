/*
 * Turns the board's keep-in and keepout collections, its component groups and its components into
 * items of the EDMD dataset body, handing each object to AddItem, AddItem_New or
 * AddChangedCompItem under a short type tag. Each method walks its collections in a fixed order
 * and skips a null collection. It also skips any object for which HasUnfilteredInstances is false.
 * In baseline mode an item's scope is the caller's scope; otherwise the keepout and component
 * methods derive it from the owner of the object's first instance. Outside baseline mode
 * FromUDTKeepouts, ConvertUDTToPlacementGroupArea and FromUDTComponents add each object twice,
 * first as an extra entry with a trailing true flag and then under its plain tag, while
 * FromUDTComponents_New adds one numbered entry per unfilered instance. In the keepout and group
 * methods the clsOptions.Instance.UseNewIDX3Project flag chooses AddItem_New, which also takes the
 * ECAD parent's Layers collection by reference, over AddItem.
 */
using System.Xml.Serialization;
using System.Xml.XPath;
using cwOPTDEF;
using cwUDTDEF;

/// <summary>
/// The EDMD Data Set object.
/// </summary>
namespace EDMD3X
{
    /// <summary>
    /// The body of the EDMD dataset.
    /// </summary>
	public partial class EDMDDataSetBody : EDMDBase
	{    
        /// <summary>
        /// Populate the dataset table with keepouts.
        /// </summary>
        /// <param name="brd">The board from which to extract the information.</param>
        /// <param name="brdAssyItem">The partlist item to use as a parent.</param>        
        /// <param name="angUnits">The angular units in use.</param>
        /// <param name="units">The linear units in use.</param>
        /// <param name="baseLine">A boolean indicating whether to fill out the Baseline version of the change.</param>
        /// <param name="scope">The item scope.</param>
        /// <param name="changes">The changes object to fill out; some items do not have the capabilty to indicate changes.</param>
        public void FromUDTKeepouts(clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine,string scope, ref EDMDChanges changes,string msgType="")
        {
            // msgAffected is the affected value given to each plain-tag call and to some OLD-tag
            // calls; it stays 0 unless the check below raises it to 1.
            int msgAffected = 0;
            // A missing changes object is created only outside baseline mode, so in a baseline
            // call a null changes reference is passed on unchanged to every add call below.
            if (changes == null && (!baseLine))
            {
                changes = new EDMDChanges();
            }

            // for baseline of the Change should treat this a MODIFIED since is just extra info 
            // in IDX3 new project option this is not needed
            if (!baseLine || (clsOptions.Instance.UseNewIDX3Project && msgType == "Change"))
            {
                // Trace: baseLine false gives 1; baseLine true with UseNewIDX3Project on and
                // msgType "Change" also gives 1; baseLine true in any other case, including the
                // default empty msgType, leaves 0.
                msgAffected = 1;
            }

            // The seven collections are visited in a fixed order, from route keep-ins to silk
            // keepouts, so the add calls happen in that order; each null collection is passed over
            // without error.
            if (brd.RouteKeepIns != null)
            {               
                foreach (clsKeepout ko in brd.RouteKeepIns)
                {
                    // A keepout for which HasUnfilteredInstances is false gets no entry at all,
                    // neither the OLD-tag entry nor the plain one.
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        // The scope is chosen from the owner of the first instance alone, so the
                        // owners of any further instances have no effect on it.
                        string FilterScope = "";
                        // Owner MCAD maps to "MCADSYSTEM", owner ECAD to "ECADSYSTEM", and any
                        // other owner value falls through to "COMMON".
                        if ((clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner))
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        // In baseline mode the owner-derived scope is thrown away and the caller's
                        // scope used instead, so the owner checks above only shape non-baseline
                        // output.
                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        // The project option is read from clsOptions.Instance for each keepout and
                        // selects between the AddItem_New and AddItem call shapes.
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            // The OLD-tag entry is added only outside baseline mode and is always
                            // added before the plain entry for the same keepout.
                            if (!baseLine)
                            {
                                // On this path the OLDRKI entry carries msgAffected only when the
                                // first instance is marked Changed. Example: outside baseline
                                // msgAffected is 1, so a Changed keepout sends 1 and any other
                                // state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKI", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKI", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            // The plain RKI entry is added in both baseline and non-baseline mode;
                            // the Layers field is passed by ref, so AddItem_New is able to replace
                            // the ECAD parent's layer collection.
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "RKI", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            // Without the new project option the OLDRKI entry gets 0 whatever the
                            // instance's Changed state, and no Layers collection is passed.
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKI", null, 0, true, ref changes);
                            }
                            // The plain entry here receives msgAffected, so it is 1 outside
                            // baseline and 0 in baseline mode.
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "RKI", null, msgAffected, ref changes);
                        }                                               
                    }
                }
            }

            // Component keep-ins repeat the owner, scope and two-entry steps of route keep-ins,
            // with the tags OLDCKI and CKI.
            if (brd.CompKeepIns != null)
            {
                foreach (clsKeepout ko in brd.CompKeepIns)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        // As above, only the first instance's owner decides between MCADSYSTEM,
                        // ECADSYSTEM and COMMON.
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // Only the first instance's Changed value decides whether the
                                // OLDCKI entry carries msgAffected or 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKI", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKI", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CKI", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                // On the AddItem path the OLDCKI entry again receives 0 and the
                                // trailing true flag.
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKI", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CKI", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Route keepouts follow the same pattern with the tags OLDRKO and RKO.
            if (brd.RouteKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.RouteKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDRKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "RKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDRKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "RKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Component keepouts follow the same pattern with the tags OLDCKO and CKO.
            if (brd.CompKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.CompKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDCKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDCKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Via keepouts follow the same pattern with the tags OLDVKO and VKO.
            if (brd.ViaKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.ViaKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDVKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDVKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDVKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "VKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDVKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "VKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Trace keepouts follow the same pattern with the tags OLDTKO and TKO.
            if (brd.TraceKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.TraceKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDTKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "TKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "TKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Test point keepouts follow the same pattern with the tags OLDTPKO and TPKO.
            if (brd.TestPKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.TestPKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDTPKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTPKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTPKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "TPKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDTPKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "TPKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }

            // Silk keepouts are the last collection, with the tags OLDSKO and SKO; the method
            // returns nothing and its effect is limited to the added items and the changes
            // reference.
            if (brd.SilkKeepOuts != null)
            {
                foreach (clsKeepout ko in brd.SilkKeepOuts)
                {
                    if (HasUnfilteredInstances(ko.Instances))
                    {
                        string FilterScope = "";
                        if (clsInstance.InstanceOwner.MCAD == ko.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (ko.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (!baseLine)
                            {
                                // A Changed first instance sends msgAffected with OLDSKO; any
                                // other state sends 0.
                                if (ko.Instances[0].Changed == clsInstance.InstanceChanged.Changed)
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDSKO", null, msgAffected, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                                else
                                {
                                    this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDSKO", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                                }
                            }
                            this.AddItem_New(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "SKO", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            if (!baseLine)
                            {
                                this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "OLDSKO", null, 0, true, ref changes);
                            }
                            this.AddItem(ko, ko, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "SKO", null, msgAffected, ref changes);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds each group in brd.CompGroups as a placement group area. Unlike FromUDTKeepouts it
        /// passes the caller's scope for every group without any owner check, it has no msgType
        /// parameter, and it never looks at an instance's Changed state.
        /// </summary>
        public void ConvertUDTToPlacementGroupArea(clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
        bool baseLine, string scope, ref EDMDChanges changes)
        {
            int msgAffected = 0;
            if (changes == null && (!baseLine))
            {
                changes = new EDMDChanges();
            }

            // Trace: baseLine false gives msgAffected 1 and baseLine true gives 0; the project
            // option plays no part here.
            if (!baseLine)
            {
                msgAffected = 1;
            }

            if (brd.CompGroups != null)
            {
                foreach (clsKeepout compGroup in brd.CompGroups)
                {
                    if (HasUnfilteredInstances(compGroup.Instances))
                    {
                        // Outside baseline mode a PGA entry with affected 0 and the trailing true
                        // flag is added first, on either project path.
                        if (!baseLine)
                        {
                            if (clsOptions.Instance.UseNewIDX3Project)
                            {
                                this.AddItem_New(compGroup, compGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PGA", null, 0, true, ref changes, ref brd.parentobjECAD.Layers);
                            }
                            else
                            {
                                this.AddItem(compGroup, compGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PGA", null, 0, true, ref changes);
                            }
                        }

                        // The ID is overwritten on the board's own group object between the two
                        // adds, so the PGA call sees the group's earlier ID while the
                        // PlacementGroupArea call and any later reader see the new one. Example: a
                        // group named G1 gets the ID PlacementGroupArea_G1, and a second call
                        // leaves the same value.
                        compGroup.ID = "PlacementGroupArea_" + compGroup.Name;
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            // The main entry uses the tag PlacementGroupArea and msgAffected; as
                            // in the keepout method the option chooses AddItem_New with the Layers
                            // collection by ref.
                            this.AddItem_New(compGroup, compGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PlacementGroupArea", null, msgAffected, ref changes, ref brd.parentobjECAD.Layers);
                        }
                        else
                        {
                            this.AddItem(compGroup, compGroup, ref brdAssyItem, units, angUnits, baseLine, scope, "PlacementGroupArea", null, msgAffected, ref changes);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Populate the dataset table with Components.
        /// </summary>
        /// <param name="brd">The board from which to extract the information.</param>
        /// <param name="brdAssyItem">The partlist item to use as a parent.</param>
        /// <param name="angUnits">The angular units in use.</param>
        /// <param name="units">The linear units in use.</param>
        /// <param name="baseLine">A boolean indicating whether to fill out the Baseline version of the change.</param>
        /// <param name="scope">The item scope.</param>
        /// <param name="changes">The changes object to fill out.</param>
        public void FromUDTComponents(clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes)
        {
            // msgaffected depends on baseLine alone: 1 outside baseline and 0 in baseline; no
            // msgType or project option is consulted.
            int msgaffected = 0;            
            if (!baseLine)
            {
                msgaffected = 1;
            }
            // As in the other methods, changes is created only when it is null outside baseline
            // mode.
            if (changes == null && (!baseLine))
            {
                changes = new EDMDChanges();
            }            



            // Each component with an unfiltered instance yields entries once per component,
            // however many instances it has; FromUDTComponents_New adds them per instance instead.
            if (brd.Components != null)
            {
                foreach (clsComponent comp in brd.Components)
                {
                    if (HasUnfilteredInstances(comp.Instances))
                    {
                        string FilterScope = "";
                        // The scope comes from the owner of the component's first instance, mapped
                        // to MCADSYSTEM, ECADSYSTEM or COMMON.
                        if (clsInstance.InstanceOwner.MCAD == comp.Instances[0].Owner)
                        {
                            FilterScope = "MCADSYSTEM";
                        }
                        else if (comp.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                        {
                            FilterScope = "ECADSYSTEM";
                        }
                        else
                        {
                            FilterScope = "COMMON";
                        }

                        if (baseLine)
                        {
                            FilterScope = scope;
                        }

                        // Both calls use the same CMP tag: the first, made only outside baseline,
                        // passes 0 and the trailing true flag, and the second passes msgaffected.
                        // This method calls AddItem whatever UseNewIDX3Project says and passes no
                        // Layers collection.
                        if (!baseLine)
                        {
                            this.AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CMP", null, 0, true, ref changes);
                        }
                        this.AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CMP", null, msgaffected, ref changes);
                    }
                }  
            }
        }

        /// <summary>
        /// Populate the dataset table with Components.
        /// </summary>
        /// <param name="brd">The board from which to extract the information.</param>
        /// <param name="brdAssyItem">The partlist item to use as a parent.</param>
        /// <param name="angUnits">The angular units in use.</param>
        /// <param name="units">The linear units in use.</param>
        /// <param name="baseLine">A boolean indicating whether to fill out the Baseline version of the change.</param>
        /// <param name="scope">The item scope.</param>
        /// <param name="changes">The changes object to fill out.</param>
        public void FromUDTComponents_New(clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes,string msgType = "")
        {
            // msgaffected is again 1 outside baseline and 0 in baseline mode.
            int msgaffected = 0;
            if (!baseLine)
            {
                msgaffected = 1;
            }
            if (changes == null && (!baseLine))
            {
                changes = new EDMDChanges();
            }

            if (brd.Components != null)
            {
                // i numbers the unfiltered instances across the whole board, starting at 1 and not
                // reset per component. Example: component A with unfiltered instances a1 and a2
                // and component B with b1 give 1, 2 and 3; a filtered-out instance takes no
                // number.
                int i = 1;
                foreach (clsComponent comp in brd.Components)
                {
                    // The component-level HasUnfilteredInstances check comes first, and each
                    // instance is then tested again with IsFilteredOut.
                    if (HasUnfilteredInstances(comp.Instances))
                    {
                        foreach (clsInstance inst in comp.Instances)
                        {
                            if (!inst.IsFilteredOut())
                            {
                                string FilterScope = "";
                                // The scope still comes from the component's first instance, not
                                // from inst, so all instances of one component get the same scope.
                                if (clsInstance.InstanceOwner.MCAD == comp.Instances[0].Owner)
                                {
                                    FilterScope = "MCADSYSTEM";
                                }
                                else if (comp.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                                {
                                    FilterScope = "ECADSYSTEM";
                                }
                                else
                                {
                                    FilterScope = "COMMON";
                                }

                                // In baseline mode the caller's scope replaces the owner-derived
                                // one, as in the other methods.
                                if (baseLine)
                                {
                                    FilterScope = scope;
                                }

                                // Outside baseline each instance makes exactly one
                                // AddChangedCompItem call, with no separate second entry; msgType
                                // is forwarded only on this path.
                                if (!baseLine)
                                {
                                    // msgaffected, 1 at this point, is passed only when this
                                    // instance itself is marked Changed; every other state passes
                                    // 0.
                                    if (inst.Changed == clsInstance.InstanceChanged.Changed)
                                    {
                                        this.AddChangedCompItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CMP", null, msgaffected, true, ref changes, ref brd.parentobjECAD.Layers, i, inst, msgType);
                                    }
                                    else
                                    {
                                        this.AddChangedCompItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CMP", null, 0, true, ref changes, ref brd.parentobjECAD.Layers, i, inst,msgType);
                                    }
                                }
                                else
                                {
                                     // In baseline mode AddItem_New receives msgaffected, which is
                                     // 0 here, together with the running index and the instance.
                                     this.AddItem_New(comp, comp, ref brdAssyItem, units, angUnits, baseLine, FilterScope, "CMP", null, msgaffected, ref changes, ref brd.parentobjECAD.Layers, i, inst);
                                }
                                // i advances only after an instance has been added, so the numbers
                                // stay gap-free across filtered-out instances.
                                i++;
                            }
                        }
                    }
                }
            }
        }
    }
}
