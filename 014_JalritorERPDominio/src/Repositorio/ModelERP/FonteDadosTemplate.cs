using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador das fontes de dados enviados na mensagem
    /// </summary>
    public enum FonteDadosTemplate
    {
        /// <summary>
        /// Where the message data comes from: replaced tags or a SQL query.
        /// </summary>
        [Description("Tags")]
        Tags = 1,
        [Description("Consulta SQL")]
        ConsultaSQL = 2
    }
}
