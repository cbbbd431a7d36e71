/*
 * Carries a filter's definition and its value as one flat object. Valor and ValorDescricao hold
 * the value and its text, and the CampoAuxiliar pair does the same for the auxiliary field.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades
{
    /// <summary>
    /// A custom filter or parameter (TAB_FiltrosParametrosPersonalizados) joined with the value
    /// given to it, on screen or by an automatic routine.
    /// </summary>
    public class MV_ValoresComponentes
    {
        public string Nome { get; set; }
        public ComponenteFiltrosParametros Componente { get; set; }
        public string Descricao { get; set; }
        public bool MultiplaEscolha { get; set; }
        public bool Opcional { get; set; }
        public OperacaoFiltrosParametros? Operacao { get; set; }
        public TipoCampoFiltrosParametros? TipoCampo { get; set; }
        public string Valor { get; set; }
        public string ValorDescricao { get; set; }
        public string ValorCampoAuxiliar { get; set; }
        public string ValorDescricaoCampoAuxiliar { get; set; }
        /// <summary>
        /// Marks a value given by an automatic routine rather than on screen.
        /// </summary>
        public bool RotinasAutomaticas { get; set; }
        /// <summary>
        /// Nullable here, while MV_FiltrosParametros holds it as a plain value.
        /// </summary>
        public SolicitarParametroEmTela? SolicitarParametroEmTela { get; set; }
        public string ConsultaSQLParametro { get; set; }
        public bool? CarregarInscricoesCliente { get; set; }
        public bool? CarregarGrupoEconomicoCliente { get; set; }
    }
}
