/*
 * Selects the date a period refers to: creation, forecast or completion. Values start at 1, so
 * default(TipoPeriodo), which is 0, matches no named member.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public enum TipoPeriodo
    {
        [Description("Data de Criação")]
        Data_de_Criacao = 1,
        [Description("Data de Previsão")]
        Data_de_Previsao = 2,
        [Description("Data de Finalização")]
        Data_de_Finalizacao = 3
    }
}
