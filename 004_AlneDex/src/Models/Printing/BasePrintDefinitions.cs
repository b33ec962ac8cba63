/*
 * Defines the JSON bodies for adding, reading, previewing, removing and printing labels, media and
 * printers. AddBaseDefinition supplies ID, Name and Description to the label, media and printer
 * classes, which add their own size or address members. A print request is a PrintLabels holding
 * PrintIndividual entries, and each entry lists EntityDescriptor pairs of id and type.
 */
using System.Collections.Generic;
using System.Web;
using Newtonsoft.Json;
using System.ComponentModel.DataAnnotations;

namespace AlneDex.Models.Printing
{
    /// <summary>
    /// Import / Get Base 
    /// </summary>
    public class AddBaseDefinition
    {
        /// <summary>
        /// ID is an int and not Required, so it is 0 when the JSON leaves it out.
        /// </summary>
        [JsonProperty("ID")]
        public int ID { get; set; }
        [Required]
        [JsonProperty("Name")]
        public string Name { get; set; }
        [MaxLength(1024)]
        [JsonProperty("Description")]
        public string Description { get; set; }
    }

    /// <summary>
    /// Import / Get Label
    /// </summary>
    public class AddLabelDefinition : AddBaseDefinition
    {
        /// <summary>
        /// Label sizes are doubles, while AddMediaDefinition uses whole-number Width and Height; a
        /// Required double still passes at 0.
        /// </summary>
        [Required]
        [JsonProperty("Width")]
        public double Width { get; set; }
        [Required]
        [JsonProperty("Height")]
        public double Height { get; set; }
        [Required]
        [JsonProperty("DPI")]
        public int DPI { get; set; }
        [Required]
        [JsonProperty("LabelDefinition")]
        public string LabelDefinition { get; set; }
        [JsonProperty("HasHeader")]
        public bool HasHeader { get; set; }
    }

    /// <summary>
    /// Import / Get Media
    /// </summary>
    public class AddMediaDefinition : AddBaseDefinition
    {
        [Required]
        [JsonProperty("Width")]
        public int Width { get; set; }
        [Required]
        [JsonProperty("Height")]
        public int Height { get; set; }
    }

    /// <summary>
    /// Import / Get Printer
    /// </summary>
    public class AddPrinterDefinition : AddBaseDefinition
    {
        [Required]
        [JsonProperty("IPAddress")]
        public string IPAddress { get; set; }
    }

    /// <summary>
    /// Label Preview
    /// </summary>
    public class LabelPreviewDefinition
    {
        [Required]
        [JsonProperty("LabelDefinition")]
        public string LabelDefinition { get; set; }
        [Required]
        [JsonProperty("Width")]
        public double Width { get; set; }
        [Required]
        [JsonProperty("Height")]
        public double Height { get; set; }
    }

    /// <summary>
    /// Remove Objects
    /// </summary>
    public class RemoveBaseDefinition
    {
        /// <summary>
        /// ID is a string here but an int in AddBaseDefinition.
        /// </summary>
        [Required]
        [JsonProperty("ID")]
        public string ID { get; set; }
    }


    /// <summary>
    /// Labels is a public field with no initializer, so it is null, not empty, when the JSON has no
    /// Labels array.
    /// </summary>
    public class PrintLabels
    {
        /// <summary>
        /// Individual print jobs.  Useful when each label may have different print
        /// attributes.
        /// </summary>
        [JsonProperty("Labels")]
        public List<PrintIndividual> Labels;
    }

    public class PrintIndividual : PrintBase
    {
        /// <summary>
        /// Entities is null rather than empty when the JSON omits it.
        /// </summary>
        [JsonProperty("Entities")]
        public List<EntityDescriptor> Entities;
    }

    public class EntityDescriptor
    {
        /// <summary>
        /// Both members are Required strings, so a null or empty EntityId or EntityType fails
        /// validation.
        /// </summary>
        [Required]
        [JsonProperty("EntityId")]
        public string EntityId { get; set; }
        [Required]
        [JsonProperty("EntityType")]
        public string EntityType { get; set; }
    }
}
