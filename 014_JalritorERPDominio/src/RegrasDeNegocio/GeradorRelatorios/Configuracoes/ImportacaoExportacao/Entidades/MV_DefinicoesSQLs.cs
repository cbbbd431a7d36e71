using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades
{
    /// <summary>
    /// A named query of the exported version.
    /// </summary>
    public class MV_DefinicoesSQLs
    {
        public String Nome { get; set; }
        public String SQLConsultas { get; set; }
    }
}
