/*
 * Represents a curve as a list of ids referring to a polyline, arc or circle. The referenced
 * object is resolved into one of three non-serialized fields, either by the constructors that take
 * an object or by GetCurveObject. GetPoints then turns that object into point objects by id lookup
 * and caches them. A deserialized curve therefore needs GetCurveObject before its first GetPoints
 * call, or no points are found. The constructor taking id, curve and name builds a curve from raw
 * ids alone.
 */
using System;
using System.Xml.Serialization;

namespace EDMD
{
    [XmlInclude(typeof(EDMDCompositeCurve5))]
    [XmlInclude(typeof(EDMDCompositeCurve6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCompositeCurve : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public string[] Curve;

        /// <summary>
        /// Cache filled by the first GetPoints call that resolves any object.
        /// </summary>
        [XmlIgnore]
        EDMDCartesianPoint[] points;

        [XmlIgnore]
        public EDMDPolyLine polyLineObj;

        [XmlIgnore]
        public EDMDCircleCenter circleCentreObj;

        [XmlIgnore]
        public EDMDAngleProperty angleObj;

        public bool HasCurveObject()
        {
            return angleObj != null && circleCentreObj != null && polyLineObj != null;
        }

        /// <summary>
        /// Non-exact matching is a case-insensitive substring test, so the id E1 matches the
        /// entries e1 and XE12; exact matching needs identical text.
        /// </summary>
        public bool ContainsId(string id, bool exact)
        {
            if (this.Curve != null)
            {
                foreach (string curve in this.Curve)
                {
                    if (!exact)
                    {
                        if (curve.ToUpper().Contains(id.ToUpper()))
                            return true;
                    }
                    else
                    {
                        if (curve == id)
                            return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Looks up only the first Curve entry, searching polylines, then arcs, then circles, and
        /// stops at the first match. When any of the lists has entries, Curve must be non-empty or
        /// the indexing throws.
        /// </summary>
        public void GetCurveObject(EDMDPolyLine[] pLines, EDMDAngleProperty[] arcs, EDMDCircleCenter[] cCenters)
        {
            if (this.HasCurveObject())
                return;
            if (pLines != null)
            {
                foreach (EDMDPolyLine l in pLines)
                {
                    if (l.id == this.Curve[0])
                    {
                        this.polyLineObj = l;
                        return;
                    }
                }
            }
            if (arcs != null)
            {
                foreach (EDMDAngleProperty a in arcs)
                {
                    if (a.id == this.Curve[0])
                    {
                        this.angleObj = a;
                        return;
                    }
                }
            }
            if (cCenters != null)
            {
                foreach (EDMDCircleCenter c in cCenters)
                {
                    if (c.id == this.Curve[0])
                    {
                        this.circleCentreObj = c;
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Later calls return the cached array regardless of allPoints. Arcs add their start point
        /// and then their end point; a circle adds its centre. When no object is resolved, null is
        /// returned and nothing is cached.
        /// </summary>
        public EDMDCartesianPoint[] GetPoints(EDMDCartesianPoint[] allPoints)
        {
            if (points != null)
            {
                return points;
            }
            else
            {
                if (polyLineObj != null && polyLineObj.Point != null)
                {
                    foreach (string id in polyLineObj.Point)
                    {
                        Common.AddItem(ref points, EDMDDataSetBody.GetPointById(id, allPoints), "");
                    }
                }
                if (angleObj != null)
                {
                    Common.AddItem(ref points, EDMDDataSetBody.GetPointById(angleObj.StartPoint, allPoints), "");
                    Common.AddItem(ref points, EDMDDataSetBody.GetPointById(angleObj.EndPoint, allPoints), "");
                }
                if (circleCentreObj != null)
                {
                    Common.AddItem(ref points, EDMDDataSetBody.GetPointById(circleCentreObj.Center, allPoints), "");
                }
                return points;
            }
        }

        /// <summary>
        /// Each of these constructors copies the object's id at construction, so a later change to
        /// that id does not update Curve.
        /// </summary>
        public EDMDCompositeCurve(EDMDPolyLine pl)
        {
            Common.AddItem(ref Curve, pl.id, "");
            polyLineObj = pl;
        }
        public EDMDCompositeCurve(EDMDCircleCenter cc)
        {
            Common.AddItem(ref Curve, cc.id, "");
            circleCentreObj = cc;
        }
        public EDMDCompositeCurve(EDMDAngleProperty a)
        {
            Common.AddItem(ref Curve, a.id, "");
            angleObj = a;
        }

        public EDMDCompositeCurve() { }

        public EDMDCompositeCurve(string id, string curve, string name)
        {
            this.id = id;
            Common.AddItem(ref Curve, curve, "");
            if (name != "")
                this.Name = name;
        }
    }
    [EDMDType("foundation", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve5 : EDMDCompositeCurve
    {
        public EDMDCompositeCurve5() : base() { }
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
