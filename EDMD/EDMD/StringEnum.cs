/*
 * Lets enum members carry a display string through the StringValue attribute, which
 * StringEnum.GetStringValue reads back.
 */
using System;
using System.Reflection;

namespace EDMD {
    public class StringValue : System.Attribute {
        private string _value;

        public StringValue(string value) {
            _value = value;
        }

        public string Value {
            get { return _value; }
        }

    }

    public static class StringEnum {
        public static string GetStringValue(Enum value) {
            string output = null;
            Type type = value.GetType();

            // Looks up the enum member by its name; a member without the attribute yields null.
            FieldInfo fi = type.GetField(value.ToString());
            StringValue[] attrs = fi.GetCustomAttributes(typeof(StringValue), false) as StringValue[];
            if (attrs.Length > 0)
                output = attrs[0].Value;
            return output;
        }
    }
}
