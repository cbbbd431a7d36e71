using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades
{
    /// <summary>
    /// A custom filter or parameter (TAB_FiltrosParametrosPersonalizados) of a report version or of a
    /// dashboard, as the screens edit it, with its fixed choices.
    /// </summary>
    public class MV_FiltrosParametros
    {
        /// <summary>
        /// The choice list starts empty so callers can add to it without a null check.
        /// </summary>
        public MV_FiltrosParametros()
        {
            FiltrosParametrosItens = new List<MV_FiltrosParametrosItens>();
        }

        public Int32 Cod { get; set; }
        public Int32? CodGeradorRelatoriosVersoes { get; set; }
        public Int32? CodIndicadoresNewDashboards { get; set; }
        public Int32? CodUsuarios { get; set; }
        public ComponenteFiltrosParametros Componente { get; set; }
        public String ConsultaSQLComponentePersonalizado { get; set; }
        public String ConsultaSQLParametro { get; set; }
        public String Descricao { get; set; }
        public Boolean PermiteMultiplaSelecaoItens { get; set; }
        public String Nome { get; set; }
        public Boolean Opcional { get; set; }
        public Boolean Obrigatorio { get; set; }
        public OperacaoFiltrosParametros? Operacao { get; set; }
        public Int32 Ordem { get; set; }
        public TipoCampoFiltrosParametros? TipoCampo { get; set; }
        public TipoComponenteFiltrosParametros? TipoComponente { get; set; }
        public TipoParametroFiltrosParametros? TipoParametro { get; set; }
        public SolicitarParametroEmTela SolicitarParametroEmTela { get; set; }
        public TipoRegistroFiltrosParametros TipoRegistro { get; set; }
        public OrigemFiltrosParametros Origem { get; set; }
        public Boolean? CarregarInscricoesCliente { get; set; }
        public Boolean? CarregarGrupoEconomicoCliente { get; set; }

        /// <summary>
        /// Screen state only: whether an existing filter is being edited.
        /// </summary>
        public Boolean Edit { get; set; }
        public List<MV_FiltrosParametrosItens> FiltrosParametrosItens { get; set; }
    }
}
