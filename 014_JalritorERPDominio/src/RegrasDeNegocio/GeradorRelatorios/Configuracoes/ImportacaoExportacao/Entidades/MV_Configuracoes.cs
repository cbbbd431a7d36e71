using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades
{
    /// <summary>
    /// The exported file of a report version: the report's settings, the version's text and what
    /// belongs to the version (files, SQL definitions, custom filters and their choices).
    /// VersaoExportacao is the layout of the file.
    /// </summary>
    public class MV_Configuracoes
    {
        public Int32 VersaoExportacao { get; set; }
        public String Titulo { get; set; }
        public String Descricao { get; set; }
        public GeradorRelatoriosFinalidade? Finalidade { get; set; }
        public GeradorRelatoriosTelaMenu? TelaMenu { get; set; }
        public Boolean RelatorioPadrao { get; set; }
        public Int32 CodMenuTipos { get; set; }
        public Int32? CodMenuSubTipos { get; set; }
        public Boolean ImprimirFiltrosRelatorio { get; set; }
        public Int32 PaginasPorFolha { get; set; }
        public String TextoVersao { get; set; }
        public ModoImpressao? FormatoPadrao { get; set; }
        public List<MV_Arquivos> Arquivos { get; set; }
        public List<MV_DefinicoesSQLs> DefinicoesSQLs { get; set; }
        public List<MV_FiltrosParametros> FiltrosParametros { get; set; }
        public List<MV_FiltrosParametrosItens> FiltrosParametrosItens { get; set; }
    }
}
