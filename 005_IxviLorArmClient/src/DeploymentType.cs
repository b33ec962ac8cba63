/*
 * How the IxviLor web service is deployed, as read from the deploymentType attribute of
 * MIMfgVersion.xml by ServerHelper.GetMiMfgVersion. A file without the attribute reads as
 * Standard (a server on IIS); 017's updater writes "AzureAppService" into the file it uploads to an
 * Azure web app, which reads back as AzureWebApp.
 */
using System.Xml.Serialization;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// Deployment type of the web service
    /// </summary>
    public enum DeploymentType
    {
        Standard = 0,
        [XmlEnum("AzureAppService")]
        AzureWebApp
    }
}
