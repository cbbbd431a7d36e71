/*
 * View model for one option item of a report filter parameter, copied into the entity by
 * GravarFiltrosParametrosItens.Gravar.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens.Entidades
{
    public class MV_FiltrosParametrosItens
    {
        public int Cod { get; set; }
        public int? CodGeradorRelatoriosFiltrosParametros { get; set; }
        public string Valor { get; set; }
        public string Descricao { get; set; }
    }
}
