/*
 * Stores a placement as a 3x3 matrix of string coefficients plus translations dx, dy and dz, and
 * converts between that form and x, y, rotation and side. SetRotation writes the 2D terms xx, xy,
 * yx and yy, negating the second row for a bottom placement. GetRotation and GetSide read those
 * same four terms back, so they expect the layout SetRotation produces. Coefficients are rounded
 * to EDMDMain.RoundAccuracy and kept as text; reads parse them back.
 */
using System;
using System.Xml.Serialization;


namespace EDMD
{
	[System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
	[XmlInclude(typeof(EDMDTransformation5))]
	[XmlInclude(typeof(EDMDTransformation9))]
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

		/// <summary>
		/// Defaults to the string value attached to Transform2D; no member here changes it.
		/// </summary>
		[EDMDElement("pdm")]
		public string TransformationType = StringEnum.GetStringValue(TransformationTypeEnum.Transform2D);

		public EDMDTransformation()
		{
		}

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

		/// <summary>
		/// Chains to the 2D constructor for the x and y terms, then fills the z row, the z column
		/// and the z translation.
		/// </summary>
		public EDMDTransformation(string xx, string xy, string xz, string yx, string yy, string yz, string zx, string zy, string zz, EDMDLengthProperty tx, EDMDLengthProperty ty, EDMDLengthProperty tz) : this(xx, xy, yx, yy, tx, ty)
		{
			this.xz = xz;
			this.yz = yz;
			this.zx = zx;
			this.zy = zy;
			this.zz = zz;
			this.dz = tz;
		}

		public EDMDTransformation(string xx, string xy, string yx, string yy, EDMDLengthProperty tx, EDMDLengthProperty ty)
		{
			this.xx = xx;
			this.xy = xy;
			this.yx = yx;
			this.yy = yy;
			this.dx = tx;
			this.dy = ty;
		}

		public double GetX()
		{
			// A missing translation reads as 0 instead of failing; GetY and GetZ behave the same
			// way.
			if (dx != null)
			{
				return StringToDouble(dx.Value);
			}
			return 0.0;
		}

		public double GetY()
		{
			if (dy != null)
			{
				return StringToDouble(dy.Value);
			}
			return 0.0;
		}

		public double GetZ()
		{
			if (dz != null)
			{
				return StringToDouble(dz.Value);
			}
			return 0.0;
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
		/// Leaves the first row unchanged and negates yx and yy, which reflects across the x axis
		/// after the rotation. At 90 degrees, yx goes from 1 to -1 and yy remains zero.
		/// </summary>
		private void ApplyReflectThenRotate()
		{
			double num = double.Parse(xx);
			double num2 = double.Parse(xy);
			double num3 = double.Parse(yx);
			double num4 = double.Parse(yy);
			num = 1.0 * num + 0.0 * num3;
			num2 = 1.0 * num2 + 0.0 * num4;
			num3 = 0.0 * num + -1.0 * num3;
			num4 = 0.0 * num2 + -1.0 * num4;
			xx = Math.Round(num, EDMDMain.RoundAccuracy).ToString();
			xy = Math.Round(num2, EDMDMain.RoundAccuracy).ToString();
			yx = Math.Round(num3, EDMDMain.RoundAccuracy).ToString();
			yy = Math.Round(num4, EDMDMain.RoundAccuracy).ToString();
		}

		/// <summary>
		/// Reduces an angle into the range [0, one full turn) in the given units. For example, -90
		/// degrees becomes 270 and 450 becomes 90.
		/// </summary>
		public static double GetAbsRotation(double rotation, EDMDBase.AngularUnitsEnum units)
		{
			while (rotation >= ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units))
			{
				rotation -= ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			}
			while (rotation < 0.0)
			{
				rotation += ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			}
			return rotation;
		}

		public void SetRotation(double rotation, string side, EDMDBase.AngularUnitsEnum units)
		{
			double num = 0.0;
			if (side == "")
			{
				side = "TOP";
			}
			// Builds the counterclockwise rotation matrix [cos, -sin; sin, cos]. For 90 degrees
			// this gives xx 0, xy -1, yx 1 and yy 0.
			num = ConvertAngularUnits(rotation, units, EDMDBase.AngularUnitsEnum.Rads);
			xx = Math.Round(Math.Cos(num), EDMDMain.RoundAccuracy).ToString();
			xy = Math.Round(-Math.Sin(num), EDMDMain.RoundAccuracy).ToString();
			yx = Math.Round(Math.Sin(num), EDMDMain.RoundAccuracy).ToString();
			yy = Math.Round(Math.Cos(num), EDMDMain.RoundAccuracy).ToString();
			if (side.ToUpper() == "BOTTOM")
			{
				ApplyReflectThenRotate();
			}
			num = GetClockwiseRotation(num, EDMDBase.AngularUnitsEnum.Rads);
		}

		/// <summary>
		/// A value equal to a full turn, compared at 4 decimals, becomes 0, and negative values are
		/// raised by whole turns. Values above a full turn are returned unchanged.
		/// </summary>
		public static double GetClockwiseRotation(double rotation, EDMDBase.AngularUnitsEnum units)
		{
			if (Math.Round(rotation, 4) == Math.Round(ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units), 4))
			{
				rotation = 0.0;
			}
			while (rotation < 0.0)
			{
				rotation += ConvertAngularUnits(360.0, EDMDBase.AngularUnitsEnum.Degs, units);
			}
			return rotation;
		}

		public double GetRotation(EDMDBase.AngularUnitsEnum units)
		{
			double num = 0.0;
			// Acos only yields 0 to 180 degrees, so the sign comes from xy, which SetRotation
			// stores as -sin. At 270 degrees, xx is 0 and acos gives 90; sin 90 equals xy of 1, so
			// the angle is negated to -90 and normalized to 270.
			num = Math.Acos(double.Parse(xx));
			if (Math.Round(Math.Sin(num), 4) == Math.Round(double.Parse(xy), 4))
			{
				num = -num;
			}
			return GetAbsRotation(ConvertAngularUnits(num, EDMDBase.AngularUnitsEnum.Rads, units), units);
		}

		public string GetSide()
		{
			string result = "";
			// A pure rotation has xx equal to yy and yx equal to -xy. The reflected matrix of a
			// bottom placement breaks that, and any matrix that fails the test is reported as
			// BOTTOM.
			if (double.Parse(xx) == double.Parse(yy) && double.Parse(yx) == -double.Parse(xy))
			{
				result = "TOP";
			}
			else
			{
				result = "BOTTOM";
			}
			return result;
		}

		public double CalculateX()
		{
			// Applies the first row of the matrix to the translation as xx*dx + xy*dy, so dx and
			// dy must be set. CalculateY does the same with the second row.
			return double.Parse(xx) * double.Parse(dx.Value) + double.Parse(xy) * double.Parse(dy.Value);
		}

		public double CalculateY()
		{
			return double.Parse(yx) * double.Parse(dx.Value) + double.Parse(yy) * double.Parse(dy.Value);
		}
	}
}
