// Service reference proxy of the key service (the vendor's licence-gated key server, not had here):
// the contract and fault detail that ZenveNorClient.cs calls through a ChannelFactory.
using System.Runtime.Serialization;
using System.ServiceModel;

namespace ZenveNor.Client.IxviLorKeysServiceReference
{
    [DataContract]
    public class IxviLorKeysFault
    {
    }

    [ServiceContract(ConfigurationName = "IxviLorKeysServiceReference.IIxviLorKeysService")]
    public interface IIxviLorKeysService
    {
        [OperationContract]
        [FaultContract(typeof(IxviLorKeysFault))]
        string Get(string req);

        [OperationContract]
        [FaultContract(typeof(IxviLorKeysFault))]
        string GetAzureSvcAddress(string hostUrl, string absAddress, string serNum);
    }
}
