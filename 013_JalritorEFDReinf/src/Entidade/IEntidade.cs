namespace Jalritor.EFDReinf.Entidade
{
    /// <summary>
    /// Marks the classes of the EFD-Reinf model (the send and its event records).
    /// </summary>
    public interface IEntidade
    {
    }
}
