/*
 * Serializable EDMD text annotation that converts to and from UDT notes. The XML carries the text,
 * the font settings and two string references that name corner points. The corners themselves live
 * in XmlIgnore point fields. SimpleTextFromUDTNote fills those fields from metric note geometry,
 * and ToUDTNote first resolves them from a supplied point list by id. Nested classes hold the
 * string values for the font and alignment fields.
 */
using System.Xml.Serialization;
using cwUDTDEF;

namespace LORRELIO
{
   public class EDMDSimpleText: EDMDBase
   {
      [XmlElement]
      public string TextValue;

      /// <summary>
      /// Id of the point that ToUDTNote resolves into UpperLeftPoint; LowerRight works the same way
      /// for LowerRightPoint.
      /// </summary>
      [XmlElement]
      public string UpperLeft;

      [XmlElement]
      public string LowerRight;

      // <FontFace>Microsoft Sans Serif</FontFace>
      //<FontFamily>Serif</FontFamily>
      //<FontStyle>Normal</FontStyle>
      //<FontWeight>Normal</FontWeight>
      //<TextDecoration>None</TextDecoration>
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
      /// Not serialized; either set directly by SimpleTextFromUDTNote or resolved by id in
      /// ToUDTNote.
      /// </summary>
      [XmlIgnore]
      public EDMDCartesianPoint UpperLeftPoint;
      [XmlIgnore]
      public EDMDCartesianPoint LowerRightPoint;

      #region "Constrcutors"

      /// <summary>
      /// Note geometry is metric: upper-left is (Xpos, Ypos+Height) and lower-right is
      /// (Xpos+Length, Ypos), each converted into the target units. For example, Xpos 10, Ypos 5,
      /// Height 2 and Length 30 give corners (10,7) and (40,5) before conversion. The corner id
      /// strings are not set here.
      /// </summary>
      public static EDMDSimpleText SimpleTextFromUDTNote(clsNote note, UnitsEnum units)
      {
         EDMDSimpleText oSimpleText;

         oSimpleText = new EDMDSimpleText
         {
            UpperLeftPoint = new EDMDCartesianPoint(ConvertUnits(note.Xpos, UnitsEnum.Metric, units),
                                                    ConvertUnits(note.Ypos + note.Height, UnitsEnum.Metric, units), units),
            LowerRightPoint = new EDMDCartesianPoint(ConvertUnits(note.Xpos + note.Length, UnitsEnum.Metric, units),
                                                     ConvertUnits(note.Ypos, UnitsEnum.Metric, units), units),
            TextValue = note.Text,
            FontFace = note.Font,
            FontFamily = EDMDFontFamily.Serif,
            FontStyle = EDMDFontStyle.Normal,
            FontWeight = EDMDFontWeight.Normal
         };

         return oSimpleText;
      }
      #endregion
      public clsNote ToUDTNote(EDMDCartesianPoint[] points, UnitsEnum unitsIn)
      {
         clsNote objNote = new clsNote();

         if (points != null)
            {
            // A later point with a matching id overrides an earlier one, and corner points already
            // set are kept when no id matches.
            foreach(var point in points)
               {
                  if (point.id == this.UpperLeft)
                     this.UpperLeftPoint = point;
                  if (point.id == this.LowerRight)
                     this.LowerRightPoint = point;
               }
            }
         if (this.UpperLeftPoint != null)
            {
            objNote.Xpos = ConvertUnits(StringToDouble(this.UpperLeftPoint.X.Value), unitsIn, UnitsEnum.Metric);
            objNote.Ypos = ConvertUnits(StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, UnitsEnum.Metric);
            // With both corners, Ypos is the lower-right Y, Height is upper-left Y minus Ypos and
            // Length is lower-right X minus Xpos, so corners (10,7) and (40,5) give back Xpos 10,
            // Ypos 5, Height 2, Length 30. With only the upper-left, Ypos is its Y and Height and
            // Length are not assigned.
            if (this.LowerRightPoint != null)
               {
               objNote.Ypos = ConvertUnits(StringToDouble(this.LowerRightPoint.Y.Value), unitsIn, UnitsEnum.Metric);
               objNote.Height = ConvertUnits(StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, UnitsEnum.Metric) - objNote.Ypos;
               objNote.Length = ConvertUnits(StringToDouble(this.LowerRightPoint.X.Value), unitsIn, UnitsEnum.Metric) - objNote.Xpos;
               }
            }
         objNote.Text = this.TextValue;
         return objNote;
      }
      /// <summary>
      /// Values for the TextDecoration field.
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
      /// <summary>
      /// Alignment values are lower-case, unlike the font constants.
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
