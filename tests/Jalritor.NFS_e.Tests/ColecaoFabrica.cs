using Xunit;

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
