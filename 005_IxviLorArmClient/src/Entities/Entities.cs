/*
 * The Azure Resource Manager response bodies that ArmClient and its forms read, with only the
 * members they use. Newtonsoft.Json matches property names without regard to case, so a JSON name
 * is given only where it differs from the property name. List responses wrap their items in Value.
 */
using System.Collections.Generic;
using System.Security;
using Newtonsoft.Json;

namespace IxviLor.Arm.Client.Entities
{
    /// <summary>Provider type checked by ArmClient.IsNameAvailable</summary>
    public enum ResourceType
    {
        AppService,
        SqlServer,
        StorageAccount
    }

    /// <summary>An ARM error: the "error" object of an error response</summary>
    public class Error
    {
        public string Message { get; set; }
    }

    /// <summary>The body of an ARM error response</summary>
    public class DefaultErrorResponse
    {
        public Error Error { get; set; }
    }

    /// <summary>A subscription; the subscription combo box shows DisplayName and keeps SubscriptionId</summary>
    public class Subscription
    {
        public string SubscriptionId { get; set; }
        public string DisplayName { get; set; }
    }

    public class Subscriptions
    {
        public IList<Subscription> Value { get; set; }
    }

    /// <summary>A tenant; the tenant combo box shows DisplayName and keeps TenantId</summary>
    public class TenantIdDescription
    {
        public string TenantId { get; set; }
        public string DisplayName { get; set; }
    }

    public class TenantListResult
    {
        public IList<TenantIdDescription> Value { get; set; }
    }

    /// <summary>A resource group; ConfirmServerForm shows Name and keeps Id</summary>
    public class ResourceGroup
    {
        public string Id { get; set; }
        public string Name { get; set; }
    }

    public class ResourceGroups
    {
        public IList<ResourceGroup> Value { get; set; }
    }

    /// <summary>The tags that ArmClient puts on the resources it creates</summary>
    public class Tags
    {
        public string CreatedBy { get; set; }
    }

    /// <summary>A resource, such as a web app (Type "Microsoft.Web/sites") or a storage account</summary>
    public class Resource
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Type { get; set; }
        public Tags Tags { get; set; }
    }

    public class Resources
    {
        public IList<Resource> Value { get; set; }
    }

    public class FileShareProperties
    {
        public IDictionary<string, string> Metadata { get; set; }
    }

    /// <summary>A file share of a storage account, listed with its metadata</summary>
    public class FileShareItem
    {
        public string Name { get; set; }
        public FileShareProperties Properties { get; set; }
    }

    public class FileShareItems
    {
        public IList<FileShareItem> Value { get; set; }
    }

    /// <summary>A storage account access key, read through SecureStringConverter</summary>
    public class Key
    {
        public SecureString Value { get; set; }
    }

    /// <summary>The listKeys response, whose list is named "keys"</summary>
    public class Keys
    {
        [JsonProperty("keys")]
        public IList<Key> Value { get; set; }
    }

    /// <summary>Where a session's backup lives, built by ArmClient.GetBackupLocation</summary>
    public class BackupLocation
    {
        public string StorageAccountName { get; set; }
        public SecureString KeyValue { get; set; }
        public string FileShareName { get; set; }
    }

    /// <summary>The SKU sent with a new app service plan</summary>
    public class Sku
    {
        public string Name { get; set; }
    }

    // Returned by ArmClient to its callers; no member of these is read in this program.
    public class AppServicePlan { }
    public class Site { }
    public class Region { }
    public class Regions
    {
        public IList<Region> Value { get; set; }
    }
    public class ServerFarmSku { }
    public class ServerFarmSkus
    {
        public IList<ServerFarmSku> Value { get; set; }
    }
    public class StorageAccountSku { }
    public class StorageAccountSkus
    {
        public IList<StorageAccountSku> Value { get; set; }
    }
    public class RetailPrices { }
}
