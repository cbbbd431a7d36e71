/*
 * Carries one SQL definition of a report version between queries, the save logic and callers.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs.Entidades
{
    public class MV_DefinicoesSQLs
    {
        public int Cod { get; set; }

        public int CodGeradorRelatoriosVersoes { get; set; }

        public string Nome { get; set; }

        public string SQLConsultas { get; set; }
    }
}
