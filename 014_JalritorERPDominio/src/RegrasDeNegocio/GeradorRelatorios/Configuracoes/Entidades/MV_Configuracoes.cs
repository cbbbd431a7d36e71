using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Entidades
{
    /// <summary>
    /// A user-defined report (TAB_GeradorRelatorios) as its configuration screen lists and saves it;
    /// Versao is a new version to add to it on saving.
    /// </summary>
    public class MV_Configuracoes
    {
        public Int32 Cod { get; set; }
        public Int32 CodUsuarios { get; set; }
        public String Titulo { get; set; }
        public String Descricao { get; set; }
        public Int32 CodMenuTipos { get; set; }
        public Int32? CodMenuSubTipos { get; set; }
        public GeradorRelatoriosFinalidade? Finalidade { get; set; }
        public GeradorRelatoriosTelaMenu? TelaMenu { get; set; }
        public Boolean RelatorioPadrao { get; set; }
        public Boolean ImprimirFiltrosRelatorio { get; set; }
        public Int32 PaginasPorFolha { get; set; }
        public Int32 QuantidadeDeVias { get; set; }
        public Boolean GerarUmCodigoPorDocumento { get; set; }
        public ModoImpressao? FormatoPadrao { get; set; }
        public TAB_GeradorRelatoriosVersoes Versao { get; set; }
    }
}
