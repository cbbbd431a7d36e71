/*
 * Kinds of occurrence that can be recorded, from plain records and alerts to observations attached
 * to service orders, orders and shipments.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;
using AtualizacaoDataBase.Enumerados;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoOcorrencia
    {
        [Description("Registro")]
        Registro = 0,
        [Description("Alerta")]
        Alerta = 1,
        [Description("Ocorrência")]
        Ocorrencia = 2,
        /// <summary>
        /// Only this member carries a ModulosHelper attribute, which ties it to
        /// ModuloOrdemManutecao.
        /// </summary>
        [Description("Observações O.S.")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloOrdemManutecao)]
        ObservacoesOS = 3,
        [Description("Observações Pedidos")]
        ObservacoesPED = 4,
        [Description("Observações Expedições")]
        ObservacoesEXP = 5,
        [Description("Todos")]
        Todos = 6,
    }
}
