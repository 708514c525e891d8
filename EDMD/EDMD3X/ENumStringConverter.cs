/*
 * Reads the StringValue attribute placed on an enum member, so each member can carry its own text;
 * GetStringValue is an extension method that can be called on any enum value.
 */
using System;
using System.Reflection;

namespace EDMD3X
{
    public class StringValue : System.Attribute
    {
        private string _value;

        public StringValue(string value)
        {
            _value = value;
        }

        public string Value
        {
            get { return _value; }
        }
    }

    public static class StringEnum
    {
        public static string GetStringValue(this Enum value)
        {
            string output = null;

            Type type = value.GetType();

            var fi = type.GetField(value.ToString());

            StringValue[] attrs = fi.GetCustomAttributes(typeof(StringValue),
                false) as StringValue[];
            // Returns null when the member has no StringValue; otherwise the first one found is
            // used.
            if (attrs.Length > 0)
            {
                output = attrs[0].Value;
            }

            return output;
        }
    }
}
