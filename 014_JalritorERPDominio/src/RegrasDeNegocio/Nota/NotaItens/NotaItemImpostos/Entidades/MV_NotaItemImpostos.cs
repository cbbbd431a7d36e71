/*
 * Carries the tax, customs and pricing values of one invoice item between the caller and
 * GravarNotaItemImpostos, which looks up the stored item by Cod and copies these values onto it.
 * It holds no logic of its own. The only preset value is habilitadoCodigoMotivoDesoneracaoICMS,
 * which starts false; every other member keeps its type default until the caller sets it.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotaItemImpostos.Entidades
{
    public class MV_NotaItemImpostos
    {
        public bool edit { get; set; }
        public decimal AliquotaFCPICMS { get; set; }
        public decimal AliquotaFCPST { get; set; }
        public decimal AliquotaICMDiferido { get; set; }
        public decimal BaseCalculoFCPICMS { get; set; }
        public decimal BaseCalculoIPI { get; set; }
        public decimal BaseCalculoFCPST { get; set; }
        public decimal BaseCalculoICMSubstituicao { get; set; }
        public decimal BaseCalculoFCPSTRetidoCompra { get; set; }
        public decimal BaseCalculoICMSubstituicaoRetidoCompra { get; set; }
        /// <summary>
        /// Primary key of the stored invoice item; Gravar fails with a business-rule error when no
        /// item has this key.
        /// </summary>
        public int Cod { get; set; }
        public int? CodNotas { get; set; }
        public int? CodProdutos { get; set; }
        public string CSTIPI { get; set; }
        /// <summary>
        /// Kept as a byte. Gravar reads zero as no reason given, and rejects that only when
        /// ValorICMSDesonerado is above zero and the enabling flag below is true.
        /// </summary>
        public byte CodigoMotivoDesoneracaoICMS { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
        public string CodigoNaturezaRendimento { get; set; }
        public string CodigoFabricante { get; set; }
        public string CFOP { get; set; }
        public string CST { get; set; }
        public string CSOSN { get; set; }
        public bool DesconsiderarIcmsDesoneradoTotalNF { get; set; }
        public DateTime? DataDesembaraco { get; set; }
        public DateTime? DataDI { get; set; }
        public int? FormaIntermediacao { get; set; }
        public string LocalDesembaraco { get; set; }
        public string NumeroDrawback { get; set; }
        public string NumeroDI { get; set; }
        public string NumeroRegistroExportacao { get; set; }
        public int? NumeroAdicao { get; set; }
        public int? NumeroSequencialAdicao { get; set; }
        public decimal OutrosValoresAdicionaisCompra { get; set; }
        public decimal OutrosValoresComerciaisCompra { get; set; }
        public decimal PercentualAliquotaSubstituicaoTributariaRetidoCompra { get; set; }
        public decimal PercentualAliquotaFCPSTRetidoCompra { get; set; }
        /// <summary>
        /// Gravar requires this to be nonzero whenever ValorSubstituicaoTributaria is above zero.
        /// For example, 12.30 of ST with 0 here is rejected, and the error names this property as
        /// the invalid field.
        /// </summary>
        public decimal PercentualSubstituicaoTributaria { get; set; }
        public decimal PercentualAliquotaIPI { get; set; }
        /// <summary>
        /// Stored on the entity as text through decimal.ToString, so the stored form follows the
        /// current culture's decimal separator.
        /// </summary>
        public decimal PercentualAliquotaICM { get; set; }
        public decimal ValorAcrescimo { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal ValorFrete { get; set; }
        public decimal ValorDespesas { get; set; }
        public decimal ValorSeguro { get; set; }
        public decimal ValorBase { get; set; }
        public decimal ValorICM { get; set; }
        public decimal ValorFCPICMS { get; set; }
        public decimal ValorICMSDesonerado { get; set; }
        public decimal ValorAbatimento { get; set; }
        public decimal ValorIsentoICM { get; set; }
        public decimal ValorOutrasICM { get; set; }
        public decimal ValorICMDiferido { get; set; }
        public decimal ValorICMOperacao { get; set; }
        public decimal ValorIPI { get; set; }
        public decimal ValorSubstituicaoTributaria { get; set; }
        public decimal ValorFCPST { get; set; }
        public decimal ValorSubstituicaoTributariaRetidoCompra { get; set; }
        public decimal ValorFCPSTRetidoCompra { get; set; }
        /// <summary>
        /// Nullable with a false default. Only an explicit true turns on the rule that a positive
        /// ValorICMSDesonerado needs a reason code, so false and null both skip it.
        /// </summary>
        public bool? habilitadoCodigoMotivoDesoneracaoICMS { get; set; } = false;
        public decimal ValorGuiaSTCompra { get; set; }
        public decimal ValorGuiaFCPSTCompra { get; set; }
        public decimal ValorDiferencialAliquotaCompra { get; set; }
        public decimal ValorCDO { get; set; }
        public decimal ValorFETHAB { get; set; }
        public decimal ValorIMAFIR { get; set; }
        public decimal ValorFUNDERSUL { get; set; }
        public decimal ValorFUNDEMS { get; set; }
        public decimal ValorIAGRO { get; set; }
        public decimal ValorFUNDEINFRA { get; set; }
        public decimal ValorII { get; set; }
        /// <summary>
        /// Unlike ValorII, these import values are nullable, and Gravar assigns them directly to
        /// the entity, so a null here is carried over as null.
        /// </summary>
        public decimal? ValorBaseCalculoII { get; set; }
        public decimal? ValorDespesaAduaneira { get; set; }
        public decimal? ValorAFRMM { get; set; }
        public int? ViaTransporte { get; set; }
        public string UFDesembaraco { get; set; }
    }
}
