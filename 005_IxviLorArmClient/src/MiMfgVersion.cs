using System.Xml.Serialization;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// Information about the MiMfg release
    /// </summary>
    [XmlRoot("version")]
    public class MiMfgVersion
    {
        /// <summary>
        /// Gets or sets Deployment type
        /// </summary>
        [XmlAttribute("deploymentType")]
        public DeploymentType DeploymentType { get; set; }

        /// <summary>
        /// Gets or sets the version information
        /// </summary>
        [XmlText]
        public string Version { get; set; }
    }
}
