namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Enumerador para o tipo de chave.
    /// </summary>
    public enum TipoChave
    {
        /// <summary>
        /// Sem chave.
        /// </summary>
        None = 0,

        /// <summary>
        /// Chave autoincremento implementada como Identity.
        /// </summary>
        Identity = 1,

        /// <summary>
        /// Chave autoincremento implementada como Sequence.
        /// </summary>
        Sequence = 2
    }
}
