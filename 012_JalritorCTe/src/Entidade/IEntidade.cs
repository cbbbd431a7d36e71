namespace Jalritor.CT_e.Entidade
{
    /// <summary>
    /// Marks the classes of the CT-e model (the document, its events and their child records).
    /// </summary>
    public interface IEntidade
    {
    }
}
