using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Identificação da empresa quanto a produção e reembalagem
    /// </summary>
    public enum IdentificacaoEmpresa
    {
        /// <summary>
        /// Zero is Produtor, so an unset field reads as producer.
        /// </summary>
        [Description("Produtor")]
        Produtor = 0,
        [Description("Reembalador")]
        Reembalador = 1
    }

}
