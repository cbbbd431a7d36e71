using Xunit;

// Under Mono the test host was seen to crash now and then while classes ran side by side (the
// factory tests' web request and services file, the DANFSe's native drawing); all run in turn.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// Tests that go through the factory share the city services file beside the program and the
    /// program's web request: they run one at a time.
    /// </summary>
    [CollectionDefinition("Fabrica", DisableParallelization = true)]
    public class ColecaoFabrica
    {
    }
}
