/*
 * Extension helpers for data handling: finding a row in a DataView by several column values,
 * reading an object's properties into a name-to-value dictionary, and turning such a dictionary,
 * nested ones included, into an ExpandoObject.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;

namespace AlneDex.Classes
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Returns the view index of the first row whose columns all match values pairwise, or -1
        /// when the two arrays differ in length or no row matches.
        /// </summary>
        public static int FindByColumnValues(this DataView dataView, object[] values, DataColumn[] columns)
        {
            int foundIndex = -1;
            if (values.Length != columns.Length)
            {
                return foundIndex;
            }

            for (int i = 0; i < dataView.Count; i++)
            {
                int successCount = 0;
                for (int j = 0; j < columns.Length; j++)
                {
                    var colValue = dataView[i].Row[columns[j]];
                    // A pair matches when it is the same object, both are DBNull, or their
                    // ToString forms agree; so a cell holding int 5 matches the value "5", but a
                    // DBNull cell never matches null.
                    if ((colValue != values[j]) 
                            && (!Convert.IsDBNull(colValue) || !(Convert.IsDBNull(values[j])))
                                && (colValue?.ToString() != values[j]?.ToString()))
                    {
                        break;
                    }
                    successCount++;
                }
                if(successCount == columns.Length)
                {
                    foundIndex = i;
                    break;
                }
            }
            return foundIndex;
        }
        public static System.Collections.Generic.IDictionary<string, object> AsDictionary(this object source,
                BindingFlags bindingAttr = BindingFlags.DeclaredOnly | BindingFlags.Public | BindingFlags.Instance)
        {
            // With the default flags, only the public instance properties declared on the runtime
            // type itself are read, not inherited ones.
            return source.GetType().GetProperties(bindingAttr).ToDictionary
            (
                propInfo => propInfo.Name,
                propInfo => propInfo.GetValue(source, null)
            );
        }

        public static System.Dynamic.ExpandoObject ToExpando(this IDictionary<string, object> source)
        {
            IDictionary<string, object> expando = new System.Dynamic.ExpandoObject();
            foreach (var pair in source)
            {
                var nested = pair.Value as IDictionary<string, object>;
                // Nested dictionaries are converted recursively; existing ExpandoObjects and all
                // other values are stored as they are.
                expando[pair.Key] = nested != null && !(nested is System.Dynamic.ExpandoObject) ? nested.ToExpando() : pair.Value;
            }
            return (System.Dynamic.ExpandoObject)expando;
        }
    }
}
