namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Marks the classes of the NF-e model (the invoice and its child records).
    /// </summary>
    public interface IEntidade
    {
    }
}
