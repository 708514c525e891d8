/*
 * Converts notes between the cwUDTDEF note model, whose positions and sizes are metric, and the
 * EDMD simple text, whose box is given by upper-left and lower-right corner points in a chosen
 * unit. SimpleTextFromUDTNote fills the corner point objects directly, while ToUDTNote first
 * resolves the UpperLeft and LowerRight point ids against a supplied list. The nested classes hold
 * string values for the font and alignment fields.
 */
using cwUDTDEF;
using System.Xml.Serialization;
using static EDMD30.EDMDBase;

namespace EDMD30
{
    public class EDMDSimpleText : EDMDBase
    {
        /// <summary>
        /// UpperLeft and LowerRight hold point ids, not coordinates; ToUDTNote matches them against
        /// each point's id.
        /// </summary>
        [XmlElement]
        public string TextValue;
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


        /// <summary>
        /// Resolved corners, kept out of XML.
        /// </summary>
        [XmlIgnore]
        public EDMDCartesianPoint UpperLeftPoint;
        [XmlIgnore]
        public EDMDCartesianPoint LowerRightPoint;

        /// <summary>
        /// Upper-left is (Xpos, Ypos + Height) and lower-right is (Xpos + Length, Ypos), each
        /// converted from metric to units. Example: Xpos 10, Ypos 5, Height 3, Length 20 give
        /// corners (10, 8) and (30, 5). The id fields stay unset, and family, style and weight get
        /// fixed defaults.
        /// </summary>
        public static EDMDSimpleText SimpleTextFromUDTNote(clsNote note, UnitsEnum units)
        {
            EDMDSimpleText txt = new EDMDSimpleText()
            {
                UpperLeftPoint = new EDMDCartesianPoint(ConvertUnits(note.Xpos, UnitsEnum.Metric, units),
                                                        ConvertUnits(note.Ypos + note.Height, UnitsEnum.Metric, units),
                                                        units),
                LowerRightPoint = new EDMDCartesianPoint(ConvertUnits((note.Xpos + note.Length), UnitsEnum.Metric, units),
                                                        ConvertUnits(note.Ypos, UnitsEnum.Metric, units),
                                                        units),
                TextValue = note.Text,
                FontFace = note.Font,
                FontFamily = EDMDFontFamily.Serif,
                FontStyle = EDMDFontStyle.Normal,
                FontWeight = EDMDFontWeight.Normal
            };
            return txt;
        }

        /// <summary>
        /// Reverses the mapping after converting from unitsIn to metric: corners (10, 8) and (30,
        /// 5) give Xpos 10, Ypos 5, Height 3, Length 20. With only an upper-left corner the note
        /// gets a position but no size; with neither, only the text is copied.
        /// </summary>
        public clsNote ToUDTNote(EDMDCartesianPoint[] points, UnitsEnum unitsIn)
        {
            clsNote note = new clsNote();
            if (points != null)
            {
                foreach (EDMDCartesianPoint pt in points)
                {
                    // A later point with the same id replaces an earlier one; if none matches, a
                    // corner already set on this object is kept.
                    if (pt.id == this.UpperLeft)
                    {
                        this.UpperLeftPoint = pt;
                    }
                    if (pt.id == this.LowerRight)
                    {
                        this.LowerRightPoint = pt;
                    }
                }
            }
            if (this.UpperLeftPoint != null)
            {
                note.Xpos = ConvertUnits(StringToDouble(this.UpperLeftPoint.X.Value), unitsIn, UnitsEnum.Metric);
                // Provisional: replaced by the lower corner's Y when that corner is known, since
                // Ypos is the bottom edge.
                note.Ypos = ConvertUnits(StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, UnitsEnum.Metric);

                if (this.LowerRightPoint != null)
                {
                    note.Ypos = ConvertUnits(StringToDouble(this.LowerRightPoint.Y.Value), unitsIn, UnitsEnum.Metric);
                    note.Height = ConvertUnits(StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, UnitsEnum.Metric) - note.Ypos;
                    note.Length = ConvertUnits(StringToDouble(this.LowerRightPoint.X.Value), unitsIn, UnitsEnum.Metric) - note.Xpos;
                }
            }

            note.Text = this.TextValue;

            return note;

        }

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

        /// <summary>
        /// The alignment values are lowercase, unlike the font value sets.
        /// </summary>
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
