/*
 * Holds a placement as a 3×3 matrix kept as text entries, plus x, y and z offsets held as length
 * properties. SetRotation and the constructors fill the 2D part from an angle, negating the second
 * row for the bottom side. GetRotation and GetSide work the angle and side back out of the same
 * entries, and CalculateX and CalculateY apply the 2×2 part to the offsets. GetAbsRotation and
 * GetClockwiseRotation normalise angles in any unit by measuring a full turn through
 * EDMDBase.ConvertAngularUnits.
 */
using System;
using System.Linq;

namespace EDMD30
{
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTransformation5))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTransformation9))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDTransformation : EDMDBase
    {
        /// <summary>
        /// Entries are text parsed with double.Parse at each use, so they must hold numbers before
        /// GetRotation, GetSide or the Calculate methods run.
        /// </summary>
        [EDMD.Attributes.EDMDElement("pdm")]
        public string xx;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string xy;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string xz;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string yx;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string yy;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string yz;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string zx;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string zy;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string zz;

        /// <summary>
        /// The offsets are kept in dx, dy and dz but written under the tx, ty and tz element names.
        /// </summary>
        [EDMD.Attributes.EDMDElement("tx", "pdm")]
        public EDMDLengthProperty dx;

        [EDMD.Attributes.EDMDElement("ty", "pdm")]
        public EDMDLengthProperty dy;

        [EDMD.Attributes.EDMDElement("tz", "pdm")]
        public EDMDLengthProperty dz;

        /// <summary>
        /// A missing offset reads as 0 here rather than throwing.
        /// </summary>
        public double GetX()
        {
            if (dx != null)
            {
                return StringToDouble(dx.Value);
            }
            else
                return 0;
        }

        public double GetY()
        {
            if (dy != null)
            {
                return StringToDouble(dy.Value);
            }
            else
                return 0;
        }

        public double GetZ()
        {
            if (dz != null)
            {
                return StringToDouble(dz.Value);
            }
            else
                return 0;
        }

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

		/// <summary>
		/// Defaults to the "d2" text of Transform2D; none of the setters here change it.
		/// </summary>
		[EDMD.Attributes.EDMDElement("pdm")]
		public string TransformationType = StringEnum.GetStringValue(TransformationTypeEnum.Transform2D);

		public enum TransformationTypeEnum
		{
			[StringValue("d2")]
			Transform2D,

			[StringValue("d3")]
			Transform3D
		}

		#region Constructors
		public EDMDTransformation()
        {
        }

        /// <summary>
        /// Sets the rotation first, using side TOP or BOTTOM from onTop, then the x and y offsets.
        /// The third row and the z offset stay unset.
        /// </summary>
        public EDMDTransformation(bool onTop, double x, double y, double rotation, EDMDBase.AngularUnitsEnum angUnits)
        {
            string side = "TOP";
            if (!onTop)
            {
                side = "BOTTOM";
            }
            SetRotation(rotation, side, angUnits);
            SetX(x);
            SetY(y);
        }

        public EDMDTransformation(string xx, string xy, string xz,
                                  string yx, string yy, string yz,
                                  string zx, string zy, string zz,
                                  EDMDLengthProperty tx, EDMDLengthProperty ty, EDMDLengthProperty tz)
            : this(xx, xy, yx, yy, tx, ty)
        {
            this.xz = xz;
            this.yz = yz;
            this.zx = zx;
            this.zy = zy;
            this.zz = zz;
            this.dz = tz;
        }

        public EDMDTransformation(string xx, string xy, string yx, string yy,
                                  EDMDLengthProperty tx, EDMDLengthProperty ty)
        {
            this.xx = xx;
            this.xy = xy;
            this.yx = yx;
            this.yy = yy;
            this.dx = tx;
            this.dy = ty;
        }

		#endregion

		/// <summary>
		/// Negates the second row and leaves the first as it is: [cos, -sin; sin, cos] becomes
		/// [cos, -sin; -sin, -cos]. Example: zero rotation [1, 0; 0, 1] turns into [1, 0; 0, -1].
		/// Results are rounded to EDMDMain.RoundAccuracy places.
		/// </summary>
		void ApplyReflectThenRotate()
		{
			double dXx = double.Parse(xx);
			double dXy = double.Parse(xy);
			double dYx = double.Parse(yx);
			double dYy = double.Parse(yy);
			dXx = 1 * dXx + 0 * dYx;
			dXy = 1 * dXy + 0 * dYy;
			dYx = 0 * dXx - 1 * dYx;
			dYy = 0 * dXy - 1 * dYy;
			xx = System.Math.Round(dXx, EDMDMain.RoundAccuracy).ToString();
			xy = System.Math.Round(dXy, EDMDMain.RoundAccuracy).ToString();
			yx = System.Math.Round(dYx, EDMDMain.RoundAccuracy).ToString();
			yy = System.Math.Round(dYy, EDMDMain.RoundAccuracy).ToString();
		}

		/// <summary>
		/// Brings the rotation into the range of one full turn, starting at zero.
		/// </summary>
		public static double GetAbsRotation(double rotation, EDMDBase.AngularUnitsEnum units)
		{
			// A full turn is 360 degrees converted to units, so the loops work in degrees or
			// radians. Example in degrees: 370 becomes 10, -90 becomes 270, and 360 becomes 0.
			while (rotation >= EDMDBase.ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units))
				rotation = rotation - EDMDBase.ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			while (rotation < 0)
				rotation = rotation + EDMDBase.ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			return rotation;
		}
		/// <summary>
		/// This function sets the xx,xy,yx,yy components of the transformation to produce a rotation desired by the caller.
		/// </summary>
		public void SetRotation(double rotation, string side, EDMDBase.AngularUnitsEnum units)
		{
			double a = 0;
			if (side == "")
				side = "TOP"; // defaults to top
			a = EDMDBase.ConvertAngularUnits(rotation, units, EDMDBase.AngularUnitsEnum.Rads);
			xx = Math.Round(Math.Cos(a), EDMDMain.RoundAccuracy).ToString();
			xy = Math.Round(-Math.Sin(a), EDMDMain.RoundAccuracy).ToString();
			yx = Math.Round(Math.Sin(a), EDMDMain.RoundAccuracy).ToString();
			yy = Math.Round(Math.Cos(a), EDMDMain.RoundAccuracy).ToString();
			if (side.ToUpper() == "BOTTOM")
				ApplyReflectThenRotate();
			a = GetClockwiseRotation(a, EDMDBase.AngularUnitsEnum.Rads);
		}

		/// <summary>
		/// this function removes all erroneous stuff from the rotations
		/// </summary>
		public static double GetClockwiseRotation(double rotation, EDMDBase.AngularUnitsEnum units)
		{
			if (System.Math.Round(rotation, 4) == System.Math.Round(EDMDBase.ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units), 4))
				rotation = 0;
			while (rotation < 0)
				rotation = rotation + EDMDBase.ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			return rotation;
		}
		/// <summary>
		/// This function reads the xx, xy, yx, yy, components of the transformation and computes the rotation they represent
		/// </summary>
		public double GetRotation(EDMDBase.AngularUnitsEnum units)
		{
			double rot = 0;
            rot = Math.Acos(double.Parse(xx));
            if (Math.Round(Math.Sin(rot),4)== Math.Round(double.Parse(xy),4))
            {
				rot = -rot;
            }
			return GetAbsRotation(EDMDBase.ConvertAngularUnits(rot, EDMDBase.AngularUnitsEnum.Rads, units), units);
		}

		/// <summary>
		/// This function does two things which could fail in the future (no known cases - but who knows yet)
		/// 1) It assumes the board is reflected if the top bit is not reflected - potentially wrong
		/// 2) It assumes that if the reflection is to blame then it is only in the x direction
		/// </summary>
		public string GetSide()
		{
			string ret = "";
			// A reflected matrix always breaks one of these exact equalities, since xx == yy would
			// need cos 0 and yx == -xy would need sin 0. Example: [1, 0; 0, -1] is BOTTOM.
			if (double.Parse(xx) == double.Parse(yy) && double.Parse(yx) == -double.Parse(xy))
			{
				ret = "TOP";
			}
			else
				ret = "BOTTOM";

			return ret;
		}

		/// <summary>
		/// Multiplies the first matrix row by the offsets; dx and dy must be set, as in the Y version.
		/// </summary>
		public double CalculateX()
        {
            return double.Parse(xx)*double.Parse(dx.Value)+double.Parse(xy)*double.Parse(dy.Value);
		}

        /// <summary>
        /// Multiplies the second row by the offsets. Like CalculateX, it throws if dx or dy is
        /// null, and it ignores dz.
        /// </summary>
        public double CalculateY()
        {
            return double.Parse(yx)*double.Parse(dx.Value)+double.Parse(yy)*double.Parse(dy.Value);
        }
    }

    /// <summary>
    /// The tx, ty and tz properties read and write the base dx, dy and dz fields, so both names
    /// always share one value.
    /// </summary>
    [EDMD.Attributes.EDMDType("foundation", "EDMDTransformation")]
    public class EDMDTransformation5 : EDMDTransformation
    {
        [EDMD.Attributes.EDMDElement("d2")]
        public EDMDLengthProperty tx
        {
            get { return base.dx; }
            set { base.dx = value; }
        }

        [EDMD.Attributes.EDMDElement("d2")]
        public EDMDLengthProperty ty
        {
            get { return base.dy; }
            set { base.dy = value; }
        }

        [EDMD.Attributes.EDMDElement("d2")]
        public EDMDLengthProperty tz
        {
            get { return base.dz; }
            set { base.dz = value; }
        }

        #region Constructors
        public EDMDTransformation5()
        {
        }
        #endregion
    }

    [EDMD.Attributes.EDMDType("pdm", "EDMDTransformation")]
    public class EDMDTransformation9 : EDMDTransformation
    {
        #region Constructors
        public EDMDTransformation9()
        {
        }
        #endregion
    }
}
