/*
 * Models a circle, given by the id of its center point and a diameter, with an optional thickness,
 * and turns it into a ball segment. When built from a point object, the circle keeps that point
 * and registers itself on it, so Center reports the point's current id. ToLineSegment resolves the
 * center in a point array by that id and lets the point build the segment.
 */
namespace LORRELIO {
    
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCircleCenter5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCircleCenter6))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDCircleCenter : EDMDExtensibleObject {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;
        
        /// <summary>
        /// Id text returned by Center only while no point object is linked.
        /// </summary>
        private string mCenter = "";
        
        private EDMDCartesianPoint moCenter;
        
        private EDMDLengthProperty mDiameter;
        
        public void SetThickness(double thickness, EDMDBase.UnitsEnum units) {
            Thickness = new EDMDLengthProperty(thickness, units);
        }
        
        public double GetThickness() {
            double val = 0;
            if ((Thickness != null)) {
                _ = double.TryParse(Thickness.Value, out val);
            }
            return val;
        }
        
        /// <remarks/>
        [EDMDElement("d2")]
        public string Center {
            get {
                if ((moCenter != null)) {
                    return moCenter.id;
                }
                return this.mCenter;
            }
            set {
                this.mCenter = value;
            }
        }
        
        /// <remarks/>
        [EDMDElement("d2")]
        public EDMDLengthProperty Diameter {
            get {
                return this.mDiameter;
            }
            set {
                this.mDiameter = value;
            }
        }
        
        public EDMDCircleCenter() {
        }
        
        public EDMDCircleCenter(EDMDCartesianPoint centrePoint, double diameter, EDMDBase.UnitsEnum units) {
            this.moCenter = centrePoint;
            Diameter = new EDMDLengthProperty(diameter, units);
            centrePoint.SetCircle(this);
        }

        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCartesianPoint[] pts, double offsetX, double offsetY, EDMDBase.UnitsEnum units)
        {
            // The center is looked up by id in pts through EDMDDataSetBody.GetPointById; a null
            // result means no segment is made and null is returned.
            EDMDCartesianPoint centerPt = EDMDDataSetBody.GetPointById(this.Center, pts);
            if(centerPt != null)
            {
                // A non-empty circle name is copied to the parent component of ext's geometry when
                // both parent links are present, before the segment is made.
                if(!string.IsNullOrEmpty(this.Name))
                {
                    if(ext.parentGeometry != null)
                    {
                        if(ext.parentGeometry.parentComponent != null)
                        {
                            ext.parentGeometry.parentComponent.Name = this.Name;
                        }
                    }
                }

                // The point applies the offsets and the unit conversion and appends the ball
                // segment to ext.
                return centerPt.ToLineSegment(ext, this, offsetX, offsetY, units);
            }
            return null;
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDCircleCenter")]
    public class EDMDCircleCenter5 : EDMDCircleCenter {
        public EDMDCircleCenter5() {
        }
    }
    
    /// <remarks/>
    [EDMDType("d2", "EDMDCircleCenter")]
    public class EDMDCircleCenter6 : EDMDCircleCenter {
        public EDMDCircleCenter6() {
        }
    }
}
