/*
 * Holds one custom filter or report parameter of an exported report version as plain values, using
 * the same enumerations as the stored filter; the nullable fields may be absent from the file.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades
{
    /// <summary>
    /// A custom filter of the exported version; Cod is kept so that its choices
    /// (MV_FiltrosParametrosItens.CodFiltrosParametrosPersonalizados) can be matched to it.
    /// </summary>
    public class MV_FiltrosParametros
    {
        public Int32 Cod { get; set; }
        public String Descricao { get; set; }
        public String ConsultaSQLComponentePersonalizado { get; set; }
        /// <summary>
        /// In the report generator, a parameter whose SolicitarParametroEmTela is Nao takes the
        /// first cell of this query's result as its value instead of a screen value.
        /// </summary>
        public String ConsultaSQLParametro { get; set; }
        public String Nome { get; set; }
        public Boolean Opcional { get; set; }
        public Int32 Ordem { get; set; }
        public Boolean PermiteMultiplaSelecaoItens { get; set; }
        public OperacaoFiltrosParametros? Operacao { get; set; }
        public OrigemFiltrosParametros Origem { get; set; }
        public TipoCampoFiltrosParametros? TipoCampo { get; set; }
        public TipoComponenteFiltrosParametros? TipoComponente { get; set; }
        public TipoParametroFiltrosParametros? TipoParametro { get; set; }
        /// <summary>
        /// With TipoParametro this sorts the entry: Filtro rows and ParametroConsultaSQL parameters
        /// fill query markers, while Parametro rows of type ParametroRelatorio become report
        /// parameters.
        /// </summary>
        public TipoRegistroFiltrosParametros TipoRegistro { get; set; }
        public ComponenteFiltrosParametros Componente { get; set; }
        public SolicitarParametroEmTela SolicitarParametroEmTela { get; set; }
        public Boolean? CarregarInscricoesCliente { get; set; }
        public Boolean? CarregarGrupoEconomicoCliente { get; set; }
    }
}
