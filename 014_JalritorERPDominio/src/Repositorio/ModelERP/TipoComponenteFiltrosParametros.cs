/*
 * Sets whether a filter parameter's component draws on the database (1) or is customised (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoComponenteFiltrosParametros
    {
        [Description("Banco de Dados")]
        BancoDados = 1,
        [Description("Personalizado")]
        Personalizado = 2
    }
}
