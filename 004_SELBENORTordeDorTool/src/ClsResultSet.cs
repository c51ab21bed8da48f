/*
 * Holds the description of one result column (name, caption, type name and an attribute flag) and
 * turns a raw value into the text written to the XML output. ConvertToXmlValue picks a converter
 * by the lower-cased type name. Each converter keeps values that already have the matching .NET
 * type, parses the value's text otherwise, and returns an empty string when parsing fails. The
 * boolean converter is the exception: it always returns "1" or "0".
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace SELBENOR.TordeDorTool
{
    public class ClsResultSet
    {
        string columnName;
        string columnCaption;
        /// <summary>
        /// Matched case-insensitively by ConvertToXmlValue; any name it does not list falls back to
        /// plain ToString.
        /// </summary>
        string columnType;
        bool columnIsAttribute;

        public ClsResultSet(string name, string caption, string type , bool attribute)
        {
            columnName = name;
            columnCaption = caption;
            columnType = type;
            columnIsAttribute = attribute;
        }

        /// <summary>
        /// Leaves the type empty, so ConvertToXmlValue takes its default branch until ColumnType is
        /// set.
        /// </summary>
        public ClsResultSet() : this(string.Empty , string.Empty , string.Empty , false)
        {
        }

        public string ColumnName
        {
            get { return columnName; }
            set { columnName = value; }
        }
        public string ColumnCaption
        {
            get { return columnCaption; }
            set { columnCaption = value; }
        }
        public string ColumnType
        {
            get { return columnType; }
            set { columnType = value; }
        }
        public bool ColumnIsAttribute
        {
            get { return columnIsAttribute; }
            set { columnIsAttribute = value; }
        }

        /// <summary>
        /// value must not be null, since every branch calls GetType or ToString on it. columnType
        /// must not be null either, because of the ToLower call.
        /// </summary>
        public string ConvertToXmlValue(object value)
        {
            switch (columnType.ToLower())
            {
                case "string": return value.ToString();
                case "integer": return ObjectToIntegerString(value);
                case "datetime": return ObjectToDateTimeString(value);
                case "boolean":
                case "bool": return ObjectToBooleanString(value);
                case "double": return ObjectToDoubleString(value);
                case "long": return ObjectToLongString(value);
                default: return value.ToString();
            }
        }

        /// <summary>
        /// An int is written as is; anything else goes through int.TryParse on its text. For
        /// example "42" gives "42", while "4.2" or a value beyond the int range gives an empty
        /// string.
        /// </summary>
        string ObjectToIntegerString(object value)
        {
            string retVal = string.Empty;
            if (value.GetType() == typeof(int))
                retVal = ((int)value).ToString();
            else
                if(value.GetType() == typeof(int))
                    retVal = ((int)value).ToString();
                else
                {
                    int i = -1;
                    if (int.TryParse(value.ToString(), out i))
                        retVal = i.ToString();
                }
            return retVal;
        }
        /// <summary>
        /// Output is date only in yyyy-MM-dd form, so any time part is dropped. Text is parsed with
        /// the current culture's rules, and unparsable text gives an empty string.
        /// </summary>
        string ObjectToDateTimeString(object value)
        {
            string retVal = string.Empty;
            if (value.GetType() == typeof(DateTime))
                retVal = ((DateTime)value).ToString("yyyy-MM-dd");
            else
            {
                DateTime d;
                if (DateTime.TryParse(value.ToString(), out d))
                    retVal = d.ToString("yyyy-MM-dd");
            }
            return retVal;
        }
        /// <summary>
        /// The result is never empty: starting at "0", only true booleans or the texts "yes",
        /// "true" or "1" in any letter case produce "1".
        /// </summary>
        string ObjectToBooleanString(object value)
        {
            string retVal = "0";
            if (value.GetType() == typeof(Boolean))
                retVal = ((Boolean)value) ? "1" : "0";
            else
                if (value.GetType() == typeof(bool))
                    retVal = ((bool)value) ? "1" : "0";
                else
                    if (value.ToString().ToLower() == "yes" || value.ToString().ToLower() == "true" || value.ToString().ToLower() == "1")
                        retVal = "1";
            else
                        retVal = "0";
                
            return retVal;
        }

        string ObjectToDoubleString(object value)
        {
            string retVal = string.Empty;

            // A fresh NumberFormatInfo with "." as decimal point and no group separator makes the
            // "N" format culture-independent. It keeps its default of two decimals, so 3.14159 is
            // written as "3.14".
            System.Globalization.NumberFormatInfo nfi = new System.Globalization.NumberFormatInfo();
            nfi.NumberDecimalSeparator = ".";
            nfi.NumberGroupSeparator = "";

            if (value.GetType() == typeof(double))
                retVal = ((double)value).ToString("N", nfi);
            else
                if (value.GetType() == typeof(double))
                    retVal = ((double)value).ToString("N", nfi);
                else
                {
                    string sVal = value.ToString();
                    string sep =  System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;

                    // Whichever of ',' and '.' appears last is taken as the decimal separator and
                    // the other is treated as grouping. For example "1.234,56": ',' at index 5
                    // beats '.' at 1, so ',' becomes "$", the '.' is stripped, and "1234$56" is
                    // parsed as 1234.56, giving "1234.56".
                    int nLastIndexOfDecimal = sVal.LastIndexOfAny((",").ToCharArray());
                    int nLastIndexOfGroup = sVal.LastIndexOfAny((".").ToCharArray());
                    
                    if(nLastIndexOfDecimal > nLastIndexOfGroup)
                        sVal = sVal.Replace(",", "$");//decimal separator
                    else
                        sVal = sVal.Replace(".", "$") ;//decimal separator

                    sVal = sVal.Replace(".", "").Replace(",", "");

                    double d;
                    // "$" is swapped for the current culture's decimal separator so
                    // double.TryParse reads it as the decimal point whatever the machine's locale.
                    if (double.TryParse(sVal.Replace("$",sep),out d))
                        retVal = d.ToString("N", nfi);
                }
            return retVal;
        }

        /// <summary>
        /// Same scheme as the integer converter, but with the long range.
        /// </summary>
        string ObjectToLongString(object value)
        {
            string retVal = string.Empty;
            if (value.GetType() == typeof(long))
                retVal = ((long)value).ToString();
            else
            {
                long l;
                if (long.TryParse(value.ToString(), out l))
                    retVal = l.ToString();
            }
            return retVal;
        }
    }
}
