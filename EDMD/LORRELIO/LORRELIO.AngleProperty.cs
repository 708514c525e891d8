/*
 * Models a two-dimensional arc between two points, with its included angle and an optional
 * thickness, for XML serialization. An arc can hold EDMDCartesianPoint objects, and the link goes
 * both ways: setting a point also registers this arc on that point, which lets the point push a
 * new id back into StartPoint or EndPoint. While a point object is linked, its id is written
 * instead of the stored string. The subclasses add nothing except a different XML namespace and
 * type name.
 */
namespace LORRELIO {
    
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDAngleProperty6))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDAngleProperty10))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDArc))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDAngleProperty : EDMDObject {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;
        
        /// <summary>
        /// Id text used by StartPoint only while no point object is linked; it starts as empty
        /// text, not null.
        /// </summary>
        private string mStartPoint = "";
        
        private string mEndPoint = "";
        
        private EDMDArcProperty mIncludeAngle;
        
        private EDMDCartesianPoint moStartPoint;
        
        private EDMDCartesianPoint moEndPoint;
        
        public void SetThickness(double thickness, EDMDBase.UnitsEnum units) {
            Thickness = new EDMDLengthProperty(thickness, units);
        }
        
        /// <summary>
        /// Returns 0 when no thickness is set or when its text does not parse as a double.
        /// </summary>
        public double GetThickness() {
            double val = 0;
            if ((Thickness != null)) {
                _ = double.TryParse(Thickness.Value, out val);
            }
            return val;
        }
        
        /// <remarks/>
        [EDMDElement("d2")]
        public string StartPoint {
            // A linked point's current id takes precedence over any string assigned through the
            // setter.
            get {
                if ((moStartPoint != null)) {
                    return moStartPoint.id;
                }
                return this.mStartPoint;
            }
            set {
                this.mStartPoint = value;
            }
        }
        
        /// <remarks/>
        [EDMDElement("d2")]
        public string EndPoint {
            get {
                if ((moEndPoint != null)) {
                    return moEndPoint.id;
                }
                return this.mEndPoint;
            }
            set {
                this.mEndPoint = value;
            }
        }
        
        /// <remarks/>
        [EDMDElement("d2")]
        public EDMDArcProperty IncludeAngle {
            get {
                return this.mIncludeAngle;
            }
            set {
                this.mIncludeAngle = value;
            }
        }
        
        public EDMDCartesianPoint GetStartPoint() {
            return this.moStartPoint;
        }
        
        public EDMDCartesianPoint GetEndPoint() {
            return this.moEndPoint;
        }
        
        public void SetEndPoint(EDMDCartesianPoint endpt) {
            this.moEndPoint = endpt;
            // Registers this arc as the point's end arc, so a later SetId on the point updates
            // EndPoint.
            moEndPoint.SetEndArc(this);
        }
        
        public void SetStartPoint(EDMDCartesianPoint startpt) {
            this.moStartPoint = startpt;
            moStartPoint.SetStartArc(this);
        }
        
        public EDMDAngleProperty() {
        }
        
        /// <summary>
        /// True only when both arcs have both point objects linked and each pair matches by
        /// EDMDCartesianPoint.Equals, which compares rounded coordinates. Arcs known only by id
        /// strings never compare equal, and the included angle is not compared.
        /// </summary>
        public bool Equals(EDMDAngleProperty arc) {
            return ((arc.moStartPoint != null) 
                        && ((arc.moEndPoint != null) 
                        && ((moStartPoint != null) 
                        && ((moEndPoint != null) 
                        && (moStartPoint.Equals(arc.moStartPoint) 
                        && moEndPoint.Equals(arc.moEndPoint))))));
        }
        
        /// <summary>
        /// Links both points back to this arc, so callers that keep only the points, such as
        /// FromLineSegment, can still reach the arc through them.
        /// </summary>
        public EDMDAngleProperty(EDMDCartesianPoint startPoint, EDMDCartesianPoint endPoint, double includeAngle, EDMDBase.AngularUnitsEnum angUnits) {
            IncludeAngle = new EDMDArcProperty(includeAngle, angUnits);
            this.moStartPoint = startPoint;
            this.moEndPoint = endPoint;
            startPoint.SetStartArc(this);
            endPoint.SetEndArc(this);
        }
    }
    
    /// <remarks/>
    [EDMDType("d2", "EDMDAngleProperty")]
    public class EDMDAngleProperty6 : EDMDAngleProperty {
        public EDMDAngleProperty6() {
        }
    }
    
    /// <remarks/>
    [EDMDType("prop", "EDMDAngleProperty")]
    public class EDMDAngleProperty10 : EDMDAngleProperty {
        public EDMDAngleProperty10() {
        }
    }
    
    /// <remarks/>
    [EDMDType("d2", "EDMDArc")]
    public class EDMDArc : EDMDAngleProperty {
        public EDMDArc() {
        }
    }
}
