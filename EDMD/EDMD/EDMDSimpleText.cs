/*
 * Converts between a CAD note (clsNote), held in millimetres with a position, height and length,
 * and an EDMD text box given by upper-left and lower-right corners in chosen units.
 * SimpleTextFromUDTNote builds the corners and sets a fixed serif, normal font style. ToUDTNote
 * first resolves the corner ids against a point list and then derives the position and size from
 * the corners.
 */
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD
{
	public class EDMDSimpleText : EDMDBase
	{
		/// <summary>
		/// The note's box becomes two corners: upper-left at (Xpos, Ypos + Height) and lower-right
		/// at (Xpos + Length, Ypos). Example: a note at (10, 5) mm with Height 2 and Length 30
		/// gives corners (10, 7) and (40, 5) before unit conversion.
		/// </summary>
		public static EDMDSimpleText SimpleTextFromUDTNote(clsNote note, EDMDBase.UnitsEnum units)
		{
			EDMDSimpleText edmdsimpleText = new EDMDSimpleText();
			edmdsimpleText.UpperLeftPoint = new EDMDCartesianPoint(EDMDBase.ConvertUnits(note.Xpos, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(note.Ypos + note.Height, EDMDBase.UnitsEnum.Metric, units), units);
			edmdsimpleText.LowerRightPoint = new EDMDCartesianPoint(EDMDBase.ConvertUnits(note.Xpos + note.Length, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(note.Ypos, EDMDBase.UnitsEnum.Metric, units), units);
			edmdsimpleText.TextValue = note.Text;
			edmdsimpleText.FontFace = note.Font;
			edmdsimpleText.FontFamily = EDMDSimpleText.EDMDFontFamily.Serif;
			edmdsimpleText.FontStyle = EDMDSimpleText.EDMDFontStyle.Normal;
			edmdsimpleText.FontWeight = EDMDSimpleText.EDMDFontWeight.Normal;
			return edmdsimpleText;
		}

		public clsNote ToUDTNote(EDMDCartesianPoint[] points, EDMDBase.UnitsEnum unitsIn)
		{
			clsNote clsNote = new clsNote();

			if (points != null)
			{
				foreach (EDMDCartesianPoint edmdcartesianPoint in points)
				{
					// A point matched by id replaces any corner point already set; if an id has no
					// match, that corner keeps its earlier value.
					if (edmdcartesianPoint.id == this.UpperLeft)
					{
						this.UpperLeftPoint = edmdcartesianPoint;
					}
					if (edmdcartesianPoint.id == this.LowerRight)
					{
						this.LowerRightPoint = edmdcartesianPoint;
					}
				}
			}
			if (this.UpperLeftPoint != null)
			{
				clsNote.Xpos = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.X.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
				clsNote.Ypos = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
				// Without a lower-right corner, the note keeps Ypos from the upper-left Y, and its
				// Height and Length are not set here.
				if (this.LowerRightPoint != null)
				{
					// The bottom edge becomes Ypos, and the size is the difference between the
					// corners. Corners (10, 7) and (40, 5) give Ypos 5, Height 2 and Length 30,
					// which reverses SimpleTextFromUDTNote. Only Text is copied back; the font
					// fields are not.
					clsNote.Ypos = EDMDBase.ConvertUnits(this.StringToDouble(this.LowerRightPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
					clsNote.Height = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric) - clsNote.Ypos;
					clsNote.Length = EDMDBase.ConvertUnits(this.StringToDouble(this.LowerRightPoint.X.Value), unitsIn, EDMDBase.UnitsEnum.Metric) - clsNote.Xpos;
				}
			}
			clsNote.Text = this.TextValue;
			return clsNote;
		}

		[XmlElement]
		public string TextValue;

		/// <summary>
		/// Id of the upper-left point, resolved in ToUDTNote; UpperLeftPoint holds the point itself
		/// and is not serialized.
		/// </summary>
		[XmlElement]
		public string UpperLeft;

		[XmlElement]
		public string LowerRight;

		[XmlElement]
		public string FontFace;

		[XmlElement]
		public string FontFamily;

		[XmlElement]
		public string FontStyle;

		[XmlElement]
		public string FontWeight;

		[XmlElement]
		public string TextDecoration;

		[XmlElement]
		public string VerticalAlignment;

		[XmlElement]
		public string HorizontalAlignment;

		[XmlIgnore]
		public EDMDCartesianPoint UpperLeftPoint;

		[XmlIgnore]
		public EDMDCartesianPoint LowerRightPoint;

		/// <summary>
		/// Allowed values for the style fields, which are stored as plain strings.
		/// </summary>
		public class EDMDTextDecoration
		{
			public static string None = "None";

			public static string Underline = "Underline";

			public static string Overline = "Overline";

			public static string LineThrough = "LineThrough";
		}

		public class EDMDFontFamily
		{
			public static string Serif = "Serif";

			public static string SansSerif = "SansSerif";

			public static string Cursive = "Cursive";

			public static string Monospace = "Monospace";
		}

		public class EDMDFontStyle
		{
			public static string Normal = "Normal";

			public static string Italic = "Italic";

			public static string Oblique = "Oblique";
		}

		public class EDMDFontWeight
		{
			public static string Normal = "Normal";

			public static string Bold = "Bold";

			public static string Bolder = "Bolder";

			public static string Lighter = "Lighter";
		}

		public class EDMDVerticalAlignment
		{
			public static string Top = "top";

			public static string Bottom = "bottom";

			public static string Middle = "middle";

			public static string Stretch = "stretch";
		}

		public class EDMDHorizontalAlignment
		{
			public static string Left = "left";

			public static string Right = "right";

			public static string Center = "center";

			public static string Stretch = "stretch";
		}
	}
}
