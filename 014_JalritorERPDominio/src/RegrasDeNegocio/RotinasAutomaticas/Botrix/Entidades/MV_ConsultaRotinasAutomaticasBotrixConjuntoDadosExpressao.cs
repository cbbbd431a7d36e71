/*
 * Flat read model of one data-set expression: its code, crontab schedule, exclusion expression and
 * SQL filter, without a parent link.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades {
    public class MV_ConsultaRotinasAutomaticasBotrixConjuntoDadosExpressao {
        public int Cod { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string ExpressaoExcluir { get; set; }
        public string FiltroSQLConsulta { get; set; }

    }
}
