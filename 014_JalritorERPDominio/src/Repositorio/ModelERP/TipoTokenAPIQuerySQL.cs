/*
 * Purpose of an API token's SQL: querying data (0, the default) or registering data (1).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoTokenAPIQuerySQL
    {
        [Description("Consultar Dados")]
        Consulta = 0,
        [Description("Cadastrar Dados")]
        Cadastro = 1
    }
}
