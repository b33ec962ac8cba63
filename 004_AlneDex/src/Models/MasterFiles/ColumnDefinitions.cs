/*
 * Describes the columns of a master file table. Each ColumnDefinition gives an id, a name, a
 * ColumnType and a primary key flag, and EnumerationColumnDefinition adds value-to-text pairs for
 * enumeration columns. These classes carry no JsonProperty or validation attributes. EnumMappings
 * is an IEnumerable, so a LINQ query assigned to it runs again each time it is enumerated,
 * including during serialization.
 */
using IxviLor.ClientGlobals;
using System.Collections.Generic;
using System.Security.AccessControl;
using System.Security.Cryptography;
using System.Web;

namespace AlneDex.Models.MasterFiles
{
    /// <summary>
    /// Definition of a column.
    /// This class is used in the GetMasterFileTableColumnDefinitions class
    /// </summary>
    public class ColumnDefinition
    {
        /// <summary>
        /// Column ID for this column
        /// </summary>
        public string ColumnId { get; set; }
        /// <summary>
        /// Column Name for this column
        /// </summary>
        public string ColumnName { get; set; }
        /// <summary>
        /// Column type for this column
        /// Datatype can be retrieved by converting
        /// the ColumnType to Datatype using the
        /// ColumnDefinitions.MapType method
        /// </summary>
        public ColumnType ColumnType { get; set; }
        /// <summary>
        /// True if this column is a primary key
        /// for the table
        /// </summary>
        public bool IsPrimaryKey { get; set; }
    }

    /// <summary>
    /// Definition of an enumeration column.
    /// </summary>
    public class EnumerationColumnDefinition : ColumnDefinition
    {
        /// <summary>
        /// The key/value mapping for each enumeration value in 
        /// the column definition
        /// </summary>
        public IEnumerable<EnumMapping> EnumMappings { get; set; }
    }

    /// <summary>
    /// The key/value mapping for each enumeration value in 
    /// a column definition
    /// </summary>
    public class EnumMapping
    {
        /// <summary>
        /// Constructor for enum mapping
        /// </summary>
        /// <param name="enumerationValue">The enumeration value</param>
        /// <param name="mappingValue">The textual representation of the enumMapping</param>
        public EnumMapping(string enumerationValue, string mappingValue)
        {
            // EnumMapping has no parameterless constructor, so Newtonsoft.Json builds it through
            // this one, matching the JSON property names to enumerationValue and mappingValue
            // without regard to case; new EnumMapping() does not compile.
            EnumerationValue = enumerationValue;
            MappingValue = mappingValue;
        }
        /// <summary>
        /// The enumeration value for a specific enumeration
        /// </summary>
        public string EnumerationValue { get; set; }
        /// <summary>
        /// The textual representation for a specific enumeration
        /// </summary>
        public string MappingValue { get; set; }
    }
}
