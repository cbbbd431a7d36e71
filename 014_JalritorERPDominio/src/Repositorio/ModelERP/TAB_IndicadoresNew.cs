/*
 * Holds one dashboard indicator's definition: its data source, grouping, period, presentation,
 * colours, thresholds and targets, plus the conditions, SQL parameters and user rows tied to it.
 * It belongs to one dashboard and one creator, and may link to a TAB_FinanceiroDre row and a
 * targets repository.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNew
	{
		public TAB_IndicadoresNew()
		{
			// All four collections start empty, so children can be added to a new indicator before
			// saving.
			this.TAB_IndicadoresNewCondicoes = new HashSet<TAB_IndicadoresNewCondicoes>();
			this.TAB_IndicadoresNewMetas = new HashSet<TAB_IndicadoresNewMetas>();
			this.TAB_IndicadoresNewParametrosConsultaSQL = new HashSet<TAB_IndicadoresNewParametrosConsultaSQL>();
			this.TAB_IndicadoresNewUsuarios = new HashSet<TAB_IndicadoresNewUsuarios>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// LimiarInferior and LimiarSuperior are optional decimals; the line thresholds are kept
		/// apart below, as numbers or as dates.
		/// </summary>
		public decimal? LimiarInferior { get; set; }
		public decimal? LimiarSuperior { get; set; }
		public int? CodFinanceiroDre { get; set; }
		/// <summary>
		/// Required, so every indicator sits on a dashboard and has a creator.
		/// </summary>
		public int CodIndicadoresNewDashboards { get; set; }
		public int CodUsuariosCriador { get; set; }
		public int? CodIndicadoresNewRepositorioMetas { get; set; }
		public string Titulo { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// The enum types come from RegrasDeNegocio.Indicadores, while Agrupamento and Apresentacao
		/// are plain ints.
		/// </summary>
		public FonteDados FonteDados { get; set; }
		public int Agrupamento { get; set; }
		public AgrupamentoOpcao? AgrupamentoOpcao { get; set; }
		public int? AgrupamentoOpcaoValor { get; set; }
		public bool? MostrarOutrosResultados { get; set; }
		public int? NivelPosicaoProdutosGrupos { get; set; }
		public ConsiderarValoresPedido ConsiderarValoresPedido { get; set; }
		public string ComposicaoFormula { get; set; }
		public string SQLConsulta { get; set; }
		public int Apresentacao { get; set; }
		public string Tamanho { get; set; }
		public Legenda Legenda { get; set; }
		/// <summary>
		/// PeriodoTipo is required, while the interval, value and explicit start and end dates are
		/// optional.
		/// </summary>
		public PeriodoTipo PeriodoTipo { get; set; }
		public int? PeriodoIntervalo { get; set; }
		public int? PeriodoValor { get; set; }
		public DateTime? PeriodoDataInicial { get; set; }
		public DateTime? PeriodoDataFinal { get; set; }
		public int? CasasDecimais { get; set; }
		public string Prefixo { get; set; }
		public string Sufixo { get; set; }
		/// <summary>
		/// Font sizes are nullable bytes, so a set value ranges from 0 to 255.
		/// </summary>
		public byte? TamanhoFonte { get; set; }
		public byte? TamanhoFontePrefixo { get; set; }
		public byte? TamanhoFonteSufixo { get; set; }
		/// <summary>
		/// Colours are kept as strings, and this class checks no format for them.
		/// </summary>
		public string CorBackground { get; set; }
		public string CorBackgroundLimiarInferior { get; set; }
		public string CorBackgroundLimiarSuperior { get; set; }
		public string CorDaFonte { get; set; }
		public string CorDaFonteTitulo { get; set; }
		public string CorDaFonteLimiarInferior { get; set; }
		public string CorDaFonteLimiarSuperior { get; set; }
		public int? TipoIndicadorValor { get; set; }
		public FormatoApresentacaoValor? FormatoApresentacaoValor { get; set; }
		public string AliasLimiarIndicador { get; set; }
		public string AliasLimiarLinha { get; set; }
		/// <summary>
		/// Line thresholds come as numbers or as dates, and each pair is nullable.
		/// </summary>
		public decimal? LimiarInferiorNumeroLinha { get; set; }
		public decimal? LimiarSuperiorNumeroLinha { get; set; }
		public DateTime? LimiarInferiorDataLinha { get; set; }
		public DateTime? LimiarSuperiorDataLinha { get; set; }
		public string CorLimiarInferiorLinha { get; set; }
		public string CorLimiarLinha { get; set; }
		public string CorLimiarSuperiorLinha { get; set; }
		public string JSExecutar { get; set; }

		/// <summary>
		/// The links to TAB_FinanceiroDre and the targets repository are optional, following their
		/// nullable keys.
		/// </summary>
		public virtual TAB_FinanceiroDre TAB_FinanceiroDre { get; set; }
		public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
		public virtual TAB_IndicadoresNewRepositorioMetas TAB_IndicadoresNewRepositorioMetas { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_IndicadoresNewCondicoes> TAB_IndicadoresNewCondicoes { get; set; }
		public virtual ICollection<TAB_IndicadoresNewMetas> TAB_IndicadoresNewMetas { get; set; }
		public virtual ICollection<TAB_IndicadoresNewParametrosConsultaSQL> TAB_IndicadoresNewParametrosConsultaSQL { get; set; }
		public virtual ICollection<TAB_IndicadoresNewUsuarios> TAB_IndicadoresNewUsuarios { get; set; }
	}
}
