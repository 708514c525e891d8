/*
 * Models a closed 2D composite curve as an ordered list of member ids in Curve, which is the only
 * part that is serialized. It also lets callers bind the first member to one geometry object.
 * GetCurveObject matches Curve[0] against the supplied polylines, arcs and circle centres and
 * caches the first hit in one of three XmlIgnore fields. GetPoints then turns that object's point
 * ids into points from a shared pool and caches the resulting array.
 */
using System;
using System.Linq;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// A curve having segments; specifically an ordered collection of EdmdCurves that completely bound a two-dimensional region with an unambiguous interior.
    /// </summary>
	[XmlInclude(typeof(EDMDCompositeCurve5))]
	[XmlInclude(typeof(EDMDCompositeCurve6))]
	[XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDCompositeCurve : EDMDExtensibleObject
	{
        /// <summary>
        /// A ordered list of references to the edge2d members that compose this composite curve.
        /// </summary>
		[EDMDElement("d2")] public String[] Curve/*1..*/;

        /// <summary>
        /// Cache filled by GetPoints; once it is non-null it is returned as is, even if a later
        /// call passes a different point pool.
        /// </summary>
        [XmlIgnore]
        private EDMDCartesianPoint[] points = null;
        
        [XmlIgnore]
        public EDMDPolyLine polyLineObj = null;
        [XmlIgnore]
        public EDMDCircleCenter circleCentreObj = null;
        [XmlIgnore]
        public EDMDAngleProperty angleObj = null;

        /// <summary>
        /// True only when all three cached objects are set together; the constructors and
        /// GetCurveObject each set just one of them.
        /// </summary>
        public bool HasCurveObject()
        {
            return (angleObj != null && circleCentreObj != null && polyLineObj != null);
        }

        public bool ContainsId(string id, bool exact)
        {
            if (Curve != null)
            {
                foreach (string curveId in Curve)
                {
                    // A non-exact match is a case-insensitive substring test, so id "poly" matches
                    // "CC_POLY_3"; an exact match is plain string equality.
                    if (!exact && curveId.ToUpper().Contains(id.ToUpper()))
                        return true;
                    if (exact && curveId == id)
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Only Curve[0] is looked up, in the order polylines, arcs, circle centres. The first id
        /// match is cached and the search stops, so a polyline and an arc that share an id resolve
        /// to the polyline. Curve must hold an id whenever a searched array is non-empty, since
        /// Curve[0] is read for each candidate.
        /// </summary>
        public void GetCurveObject(EDMDPolyLine[] pLines, EDMDAngleProperty[] arcs, EDMDCircleCenter[] cCenters)
        {
            if (HasCurveObject())
                return;
            if (pLines != null)
            {
                foreach (EDMDPolyLine pl in pLines)
                {
                    if (pl.id == Curve[0])
                    {
                        this.polyLineObj = pl;
                        return;
                    }
                }
            }
            if (arcs != null)
            {
                foreach (EDMDAngleProperty arc in arcs)
                {
                    if (arc.id == Curve[0])
                    {
                        this.angleObj = arc;
                        return;
                    }
                }
            }
            if (cCenters != null)
            {
                foreach (EDMDCircleCenter cCenter in cCenters)
                {
                    if (cCenter.id == Curve[0])
                    {
                        this.circleCentreObj = cCenter;
                        return;
                    }
                }
            }
            return;
        }

        /// <summary>
        /// Collects points in this order: every polyline vertex, then the arc's start and end
        /// points, then the circle centre. Ids are resolved against allPoints through
        /// EDMDDataSetBody.GetPointById. With no bound object the result stays null.
        /// </summary>
        public EDMDCartesianPoint[] GetPoints(EDMDCartesianPoint[] allPoints)
        {
            if (this.points != null)
                return this.points;
            if (this.polyLineObj != null && this.polyLineObj.Point != null)
            {
                foreach (string pointId in this.polyLineObj.Point)
                {
                    EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(pointId, allPoints), "", false);
                }
            }
            if (this.angleObj != null)
            {
                EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.angleObj.StartPoint, allPoints), "", false);
                EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.angleObj.EndPoint, allPoints), "", false);
            }
            if (this.circleCentreObj != null)
            {
                EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.circleCentreObj.Center, allPoints), "", false);
            }
            return this.points;
        }

        /// <summary>
        /// Each of these three constructors makes the object's id the single Curve entry and caches
        /// the object, so GetPoints works without calling GetCurveObject first.
        /// </summary>
        public EDMDCompositeCurve(EDMDPolyLine pl)
        {
            EDMD.Common.AddItem(ref Curve, pl.id, "", false);
            this.polyLineObj = pl;
        }
        public EDMDCompositeCurve(EDMDCircleCenter cc)
        {
            EDMD.Common.AddItem(ref Curve, cc.id, "", false);
            this.circleCentreObj = cc;
        }
        public EDMDCompositeCurve(EDMDAngleProperty a)
        {
            EDMD.Common.AddItem(ref Curve, a.id, "", false);
            this.angleObj = a;
        }

        public EDMDCompositeCurve()
            : base()
        {

        }

        /// <summary>
        /// Only an empty string skips Name; any other value, null included, is assigned.
        /// </summary>
        public EDMDCompositeCurve(string id, string curve, string name)
            : base()
        {
            this.id = id;
            EDMD.Common.AddItem(ref this.Curve, curve, "", false);
            if (name != "")
            {
                this.Name = name;
            }
        }
	}

    [EDMDType("foundation", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve5 : EDMDCompositeCurve
    {
        public EDMDCompositeCurve5()
            : base()
        {

        }
    }

    [EDMDType("d2", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve6 : EDMDCompositeCurve5
    {
        public EDMDCompositeCurve6()
            : base()
        {

        }
    }
}
