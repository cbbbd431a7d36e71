/*
 * Internal record of an operation nature: which payment kinds it allows, which price-minimum and
 * credit checks it skips, its blocking flags and sale kind, and an optional freight modality.
 */
using System;
using Newtonsoft.Json;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    class NaturezaOperacao
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }

        public int CodBanco { get; set; }
        public int CodProdPrecoTipoMinimo { get; set; }
        /// <summary>
        /// Each payment kind has its own flag and the flags are independent, so any subset,
        /// including none, may be allowed.
        /// </summary>
        public bool PermitePagamentoDinheiro { get; set; }
        public bool PermitePagamentoBoleto { get; set; }
        public bool PermitePagamentoAPrazo { get; set; }
        public bool PermitePagamentoCheque { get; set; }
        public bool PermitePagamentoCartao { get; set; }
        public bool Ativo { get; set; }
        public bool PossuiAcesso { get; set; }
        public bool NaoControlarPrecoMinimo { get; set; }
        public bool IntegrarMobile { get; set; }
        public bool AtualizaFlex { get; set; }
        public bool Tipo { get; set; }
        public bool PermiteAdicionarProdutoSemValorNF { get; set; }
        public int FinalidadeNFE { get; set; }
        public bool EnviarMovimentoIntegracoesEstaduaisAgrotoxicos { get; set; }
        public bool BloquearConsulta { get; set; }
        public bool BloquearLancamento { get; set; }
        public bool NaoBloquearVendaQuantidadeDiferenteEmbalagem { get; set; }
        public bool NaoValidarLimiteCredito { get; set; }
        public bool VendaMercadorias { get; set; }
        public bool VendaEntregaFutura { get; set; }
        /// <summary>
        /// Nullable: null leaves the freight modality unset, distinct from any enum value.
        /// </summary>
        public ModalidadeDeFrete? TipoFrete { get; set; }
        /// <summary>
        /// Newtonsoft excludes this from JSON; it stays available to server code only.
        /// </summary>
        [JsonIgnore]
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
