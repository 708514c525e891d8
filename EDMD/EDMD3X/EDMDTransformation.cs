/*
 * Holds a placement as a 3x3 matrix in text fields xx to zz plus translations dx, dy and dz.
 * SetRotation fills the 2D block with a rotation matrix and, for the bottom side, negates its
 * second row. GetRotation and GetSide read angle and side back from those entries, so they expect
 * matrices built that way. CalculateX and CalculateY apply the 2D block to the translation, and
 * EDMDTransformation5 exposes the translations again as tx, ty and tz.
 */
using System;
using cwUDTDEF;

namespace EDMD3X
{	
	/// <summary>
	/// Summary description for EDMDTransformation.
	/// </summary>
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTransformation5))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTransformation9))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDTransformation : EDMDBase
    {
        public enum TransformationTypeEnum
        {
            [StringValue("d2")]
            Transform2D,
            [StringValue("d3")]
            Transform3D
        }
		[EDMDElement("pdm")]
        public string TransformationType = StringEnum.GetStringValue(TransformationTypeEnum.Transform2D);
		[EDMDElement("pdm")]
		public string xx;
		[EDMDElement("pdm")]
		public string xy;
		[EDMDElement("pdm")]
		public string xz;
		[EDMDElement("pdm")]
		public string yx;
		[EDMDElement("pdm")]
		public string yy;
		[EDMDElement("pdm")]
		public string yz;
		[EDMDElement("pdm")]
		public string zx;
		[EDMDElement("pdm")]
		public string zy;
        [EDMDElement("pdm")]
        public string zz;

        [EDMDElement("tx", "pdm")]
        public EDMDLengthProperty dx;
        [EDMDElement("ty", "pdm")]
        public EDMDLengthProperty dy;
        [EDMDElement("tz", "pdm")]
        public EDMDLengthProperty dz;

        public double GetX()
        {
            // A missing translation reads as 0 rather than failing.
            if(dx != null)
                return StringToDouble(dx.Value);
            return 0;
        }
        public double GetY()
        {
            if(dy != null)
                return StringToDouble(dy.Value);
            return 0;
        }
        public double GetZ()
        {
            if(dz != null)
                return StringToDouble(dz.Value);
            return 0;
        }

        /// <summary>
        /// Passes in a double in drawing units and it's stored as a string in IDX
        /// </summary>
        /// <param name="x"></param>
        public void SetX(double x)
        {
            dx = new EDMDLengthProperty(x);
        }
        public void SetY(double y)
        {
            dy = new EDMDLengthProperty(y);
        }
        public void SetZ(double z)
        {
            dz = new EDMDLengthProperty(z);
        }

		public EDMDTransformation()
			: base()
		{
		}	        
        /// <summary>
        /// Sets only the 2D rotation block and the x, y translation; the z entries and dz stay
        /// null.
        /// </summary>
        public EDMDTransformation(bool onTop, double x, double y, double rotation = 0, 
            EDMDBase.AngularUnitsEnum angUnits = EDMDBase.AngularUnitsEnum.Degs)
		{
            string side = "TOP";
            if (!onTop)
                side = "BOTTOM";
            SetRotation(rotation, side, angUnits);
            SetX(x);
            SetY(y);
            
		}		
		/// <summary>
		/// Chains to the four-entry constructor for xx, xy, yx, yy, dx and dy, then fills the z
		/// row, z column and dz.
		/// </summary>
		public EDMDTransformation(string xx, string xy, string xz, string yx, string yy,
			string yz, string zx, string zy, string zz, 
			EDMDLengthProperty tx, 
			EDMDLengthProperty ty, 
			EDMDLengthProperty tz):this(xx, xy, yx, yy, tx, ty)
		{
			this.xz = xz;
			this.yz = yz;
			this.zx = zx;
			this.zy = zy;
			this.zz = zz;
			this.dz = tz;
		}
		public EDMDTransformation(string xx, string xy,
			string yx, string yy,
			EDMDLengthProperty tx, 
			EDMDLengthProperty ty)			
		{
			this.xx = xx;
			this.xy = xy;
			this.yx = yx;
			this.yy = yy;
            this.dx = tx;
            this.dy = ty;
		}

        /// <summary>
        /// Left-multiplies the 2D block by the matrix below, keeping the first row and negating the
        /// second: for a 90 degree rotation, yx goes from 1 to -1. The four entries are re-rounded
        /// to EDMDMain.RoundAccuracy.
        /// </summary>
        private void ApplyReflectThenRotate()
        {
            Double m00 = Double.Parse(this.xx);
            Double m01 = Double.Parse(this.xy);
            Double m10 = Double.Parse(this.yx);
            Double m11 = Double.Parse(this.yy);

            // 1  0
            // 0 -1

            m00 = 1 * m00 + 0 * m10;
            m01 = 1 * m01 + 0 * m11;
            m10 = 0 * m00 + -1 * m10;
            m11 = 0 * m01 + -1 * m11;


            this.xx = Math.Round(m00, EDMDMain.RoundAccuracy).ToString();
            this.xy = Math.Round(m01, EDMDMain.RoundAccuracy).ToString();
            this.yx = Math.Round(m10, EDMDMain.RoundAccuracy).ToString();
            this.yy = Math.Round(m11, EDMDMain.RoundAccuracy).ToString();
        }

        /// <summary>
        /// Steps rotation by whole turns into the range from 0 up to, but not including, one full
        /// turn, so 450 degrees gives 90 and -30 gives 330.
        /// </summary>
        public static double GetAbsRotation(double rotation, EDMDBase.AngularUnitsEnum units)
        {                        
            while (rotation >= ConvertAngularUnits(360, EDMDBase.AngularUnitsEnum.Degs, units))
            {
                rotation -= ConvertAngularUnits(360, EDMDBase.AngularUnitsEnum.Degs, units);
            }            
            while (rotation < 0)
            {
                rotation += ConvertAngularUnits(360, EDMDBase.AngularUnitsEnum.Degs, units);
            }
            return rotation;
        }
        public void SetRotation(double rotation, string side, EDMDBase.AngularUnitsEnum units)
        {
            double rot = 0;
            if (side == "")
                side = "TOP";
            rot = EDMDBase.ConvertAngularUnits(rotation, units, EDMDBase.AngularUnitsEnum.Rads);

            // The counterclockwise matrix cos, -sin over sin, cos: at 90 degrees, xx 0, xy -1, yx
            // 1, yy 0. An empty side counts as TOP, and side is compared without case.
            this.xx = Math.Round(Math.Cos(rot), EDMDMain.RoundAccuracy).ToString();
            this.xy = Math.Round(-Math.Sin(rot), EDMDMain.RoundAccuracy).ToString();
            this.yx = Math.Round(Math.Sin(rot), EDMDMain.RoundAccuracy).ToString();
            this.yy = Math.Round(Math.Cos(rot), EDMDMain.RoundAccuracy).ToString();

            if (side.ToUpper() == "BOTTOM")
            {
                ApplyReflectThenRotate();
            }

            rot = GetClockwiseRotation(rot, EDMDBase.AngularUnitsEnum.Rads);            
        }
        /// <summary>
        /// A value equal to one full turn at four decimals becomes 0, and negatives rise by whole
        /// turns (-90 degrees gives 270); values above a full turn are returned unchanged.
        /// </summary>
        public static double GetClockwiseRotation(double rotation, EDMDBase.AngularUnitsEnum units)
        {
            if (Math.Round(rotation, 4) == Math.Round(EDMDBase.ConvertAngularUnits(360, EDMDBase.AngularUnitsEnum.Degs, units), 4))
                rotation = 0;
            while (rotation < 0)
            {
                rotation += EDMDBase.ConvertAngularUnits(360, EDMDBase.AngularUnitsEnum.Degs, units);
            }
            return rotation;
        }
        /// <summary>
        /// Acos gives 0 to 180 degrees, so 90 and 270 look alike. Since a top matrix stores xy as
        /// -sin, a match with sin marks the lower half: at 270, xx is 0 and xy is 1, acos gives 90,
        /// sin 90 equals xy, and -90 becomes 270.
        /// </summary>
        public double GetRotation(EDMDBase.AngularUnitsEnum units)
        {
            Double rot = 0;            
            rot = Math.Acos(Double.Parse(this.xx));
            if (Math.Round(Math.Sin(rot), 4) == Math.Round(Double.Parse(this.xy), 4))
                rot = -rot;            
            return GetAbsRotation(EDMDBase.ConvertAngularUnits(rot, EDMDBase.AngularUnitsEnum.Rads, units), units);
        }
        /// <summary>
        /// A top matrix from SetRotation has xx equal to yy and yx equal to -xy. The bottom form
        /// breaks this; zero rotation on the bottom gives xx 1 and yy -1.
        /// </summary>
        public string GetSide()
        {
            string side = "";
            if (Double.Parse(this.xx) == Double.Parse(this.yy) && Double.Parse(this.yx) == -Double.Parse(this.xy))
            {
                side = "TOP";
            }
            else
                side = "BOTTOM";
            return side;
        }
        /// <summary>
        /// Rotates the translation by the 2D block: at 90 degrees on top with dx 10 and dy 0,
        /// CalculateX gives 0 and CalculateY gives 10.
        /// </summary>
        public double CalculateX()
        {
            // Throws when dx or dy is null or any term fails to parse.
            double x = Double.Parse(this.xx) * Double.Parse(this.dx.Value) + Double.Parse(this.xy) * Double.Parse(this.dy.Value);                        
            return x;                
        }
        public double CalculateY()
        {
            double y = Double.Parse(this.yx) * Double.Parse(this.dx.Value) + Double.Parse(this.yy) * Double.Parse(this.dy.Value);
            return y;
        }       
        
	}

    [EDMDType("foundation", "EDMDTransformation")]
    public class EDMDTransformation5 : EDMDTransformation
    {
        /// <summary>
        /// tx, ty and tz read and write the same dx, dy and dz fields, so both names always hold
        /// the same values.
        /// </summary>
        [EDMDElement("d2")]
        public EDMDLengthProperty tx
        {
            get { return dx; }
            set { dx = value; }
        }
        [EDMDElement("d2")]
        public EDMDLengthProperty ty
        {
            get { return dy; }
            set { dy = value; }
        }
        [EDMDElement("d2")]
        public EDMDLengthProperty tz
        {
            get { return dz; }
            set { dz = value; }
        }
        public EDMDTransformation5() : base() { }
    }
    [EDMDType("pdm", "EDMDTransformation")]
    public class EDMDTransformation9 : EDMDTransformation
    {
        public EDMDTransformation9(): base() { }
    }
}
