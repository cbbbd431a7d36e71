/*
 * Core columns of the general settings entity; its other partial parts add the per-area settings.
 * PlanoAtivo decrypts PlanoContratado on its first call and keeps the resulting module list in a
 * private field. That list is never reset, so a change to PlanoContratado on the same instance
 * after that first call does not change the answer.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorGeral
	{
		public int Cod { get; set; }
		public DateTime? DataUltimaVerificacaoNCM { get; set; }
		public DateTime? DataUltimaVerificacaoClassificacaoTributaria { get; set; }
		public decimal? PercentualDescontoMaximo { get; set; }
		public decimal? ValorPedidoMinimoMobile { get; set; }
		public decimal? ValorFretePadraoPedidos { get; set; }
		public decimal? ValorMinimoBoleto { get; set; }
		public string DespesasAcessoriasClienteNFHoraInicialTurno { get; set; }
		public decimal? PercentualCorrecaoPrecoVendaCustoBaseAVista { get; set; }
		public bool UtilizarComposicaoPrecoVenda { get; set; }
		public bool ObrigarNCMCotacao { get; set; }
		public int? UtilizaEFDPisCofins { get; set; }
		public string VersaoAtual { get; set; }
		public int? UsarMeiosPagamentos { get; set; }
		public int? UsarControleValorComercial { get; set; }
		public bool HabilitaAssociacaoProdutosPorEmpresa { get; set; }
		public ControleAprovacaoAlcadasOrdemCompra ControleAprovacaoAlcadasOrdemCompra { get; set; }
		public bool HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato { get; set; }
		/// <summary>
		/// PlanoAtivo reads this encrypted text once. A null or empty value gives an empty module
		/// list, so no module is active.
		/// </summary>
		public string PlanoContratado { get; set; }
		public bool SistemaFranquiasLicenca { get; set; }
	}
}
