/*
 * Maps an enum member to the text in its StringValue attribute, found by reflection on the
 * member's field, and returns null when the member has none.
 */
using System;

namespace EDMD30
{
    public class StringValue : System.Attribute
    {

        private String _value;

        public StringValue(String value)
        {
            _value = value;
        }

        public String Value
        {
            get { return _value; }
        }

    }

    public static class StringEnum
    {
        /// <summary>
        /// The value must name one declared member, because GetField looks it up by the member name
        /// that ToString gives.
        /// </summary>
        public static String GetStringValue(Enum value)
        {
            String output = null;
            Type type = value.GetType();

            System.Reflection.FieldInfo fi = type.GetField(value.ToString());
            StringValue[] attrs =
               fi.GetCustomAttributes(typeof(StringValue),
                                       false) as StringValue[];
            // Inherited attributes are not searched, and only the first match is used.
            if (attrs.Length > 0)
            {
                output = attrs[0].Value;
            }

            return output;
        }
    }
}
