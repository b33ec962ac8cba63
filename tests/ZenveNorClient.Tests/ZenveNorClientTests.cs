using System;
using Xunit;
using KeyClient = ZenveNor.Client.ZenveNorClient;

public class ZenveNorClientTests
{
    [Fact]
    public void GetValueWithoutTheKeyServiceFailsAndSuppliesNoKey()
    {
        // The caller's signing certificate is the key service's gate: an unsigned caller is refused
        // before any request is sent.
        var ex = Assert.Throws<TypeInitializationException>(() => KeyClient.GetValue(KeyClient.ReqKey.EnDe_P));
        Assert.Equal("MKey.client.1001: Unable to process request. Contact Administrator.", ex.InnerException.Message);
    }
}
