namespace Jalritor.NFS_e.Util
{
    /// <summary>
    /// Marks the NFS-e entities (invoice, item, invoice instalment, city service settings).
    /// </summary>
    public interface IEntidade
    {
    }
}
