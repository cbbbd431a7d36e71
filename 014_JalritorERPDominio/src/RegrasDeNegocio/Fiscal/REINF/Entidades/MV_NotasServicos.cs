/*
 * Represents one service note row with its financial payment and its tax values, and derives
 * amounts proportional to that payment. Most ...Pgto getters scale a stored value by the share of
 * ValorLiquido that ValorPagamentoFinanceiro covers, which RetornaPercentualPagamento computes,
 * and then round the result to two places. The IRRF pair is only rounded and is not scaled. None
 * of the getters read the properties declared from CodFormPag onward.
 */
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades
{
    public class MV_NotasServicos
    {
        public int CodFinanceiroBancosCaixa { get; set; }
        /// <summary>
        /// Nullable. A null here makes every scaled ...Pgto getter return 0, because the lifted
        /// comparison null &gt; 0 is false.
        /// </summary>
        public decimal? ValorPagamentoFinanceiro { get; set; }
        public decimal ValorLiquido { get; set; }
        public DateTime? DataPagamento { get; set; }

        /// <summary>
        /// All scaled getters follow this pattern. They return 0 when the payment is null, zero or
        /// negative, or when the source value is not positive. Otherwise they return source ×
        /// percent / 100, rounded. Example: ValorLiquido 1000 and a payment of 250 give 25 percent,
        /// so a ValorBaseCSLL of 400 yields 100.00.
        /// </summary>
        public decimal ValorBaseCSLLPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorBaseCSLL > 0 ? (ValorBaseCSLL * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorCSLLPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorCSLL > 0 ? (ValorCSLL * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        /// <summary>
        /// Unlike its neighbours, this getter is not scaled by the payment and has no
        /// positive-value guard. It returns the stored base rounded to two places, and a zero or
        /// negative value passes through unchanged.
        /// </summary>
        public decimal ValorBaseIRRFPgto
        {
            get
            {
                return ValorBaseIRRF.Round(2);
            }
        }

        public decimal ValorIRRFPgto
        {
            get
            {
                return ValorIRRF.Round(2);
            }
        }


        public decimal ValorBasePISPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorBasePIS > 0 ? (ValorBasePIS * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorPISPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorPIS > 0 ? (ValorPIS * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorBaseCOFINSPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorBaseCOFINS > 0 ? (ValorBaseCOFINS * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorCOFINSPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorCOFINS > 0 ? (ValorCOFINS * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        /// <summary>
        /// The percentage is payment × 100 / ValorLiquido, so this works out to the payment itself.
        /// ValorLiquido 1000 and a payment of 250 give 1000 × 25 / 100 = 250.00, subject only to
        /// rounding in the decimal division.
        /// </summary>
        public decimal ValorLiquidoPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorLiquido > 0 ? (ValorLiquido * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorBaseRetencaoAgregadaPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorBaseRetencaoAgregada > 0 ? (ValorBaseRetencaoAgregada * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        public decimal ValorRetencaoAgregadaPgto
        {
            get
            {
                return ValorPagamentoFinanceiro > 0 && ValorRetencaoAgregada > 0 ? (ValorRetencaoAgregada * RetornaPercentualPagamento() / 100).Round(2) : 0;
            }
        }

        /// <summary>
        /// Returns the payment as a percentage of ValorLiquido, treating a null payment as 0. For
        /// example, 300 of 1200 gives 25. The result is left unrounded, so full precision is kept
        /// until each getter rounds its final amount. ValorLiquido must be nonzero whenever this
        /// runs, because decimal division by zero throws DivideByZeroException. Callers reach it
        /// only when the payment and their own source value are positive.
        /// </summary>
        private decimal RetornaPercentualPagamento()
        {
            return ValorPagamentoFinanceiro.GetValueOrDefault() * 100 / ValorLiquido;
        }

        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public int CodClientes { get; set; }
        public int CodNotasBancosCaixa { get; set; }
        public int CodEmpresas { get; set; }
        public string Cliente { get; set; }
        public string CNPJ { get; set; }
        public string Serie { get; set; }
        public long NumeroNota { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorContabil { get; set; }
        public decimal BaseCalculoINSS { get; set; }
        public decimal ValorINSS { get; set; }
        public bool? Tipo { get; set; }
        public decimal AliquotaINSS { get; set; }
        public int CodigoTipoServicoEFDReinf { get; set; }
        public string CodigoNaturezaRendimento { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public bool TipoPessoa { get; set; }
        public decimal ValorFunrural { get; set; }
        public decimal ValorSenar { get; set; }
        public bool VendaMercadorias { get; set; }
        public int ClassificacaoTributariaReinf { get; set; }
        public string CNPJCPF { get; set; }
        public decimal ValorISSQNRetido { get; set; }
        public decimal ValorBaseCSLL { get; set; }
        public decimal ValorCSLL { get; set; }
        public decimal ValorBaseIRRF { get; set; }
        public decimal ValorIRRF { get; set; }
        public decimal ValorBaseIRRFTela { get; set; }
        public decimal ValorIRRFTela { get; set; }
        public decimal ValorBasePIS { get; set; }
        public decimal ValorPIS { get; set; }
        public decimal ValorBaseCOFINS { get; set; }
        public decimal ValorCOFINS { get; set; }
        public decimal ValorBaseRetencaoAgregada { get; set; }
        public decimal ValorRetencaoAgregada { get; set; }
        public string Situacao { get; set; }
        public bool? GerarRegistroR4010 { get; set; }
        public byte ValorAdicionalBaixaTitulos { get; set; } = 0;

        // Set by Reinf.RetornaNotas (Reinf.NotasComercializacao.cs), a query of an older notes schema that nothing calls.
        public int? CodFormPag { get; set; }
        public string DataEmissaoDate { get; set; }
        public decimal ValorBruto { get; set; }
        public int? CodPlanoCota { get; set; }
        public string NFSE { get; set; }
        public string NomeCli { get; set; }
        public string CpfCnpjCliente { get; set; }
        public bool? RetencaoReceita { get; set; }
        public string TipoTributacaoNFSE { get; set; }
        public int? CodCFOP { get; set; }
        public string MunicipioCli { get; set; }
        public string Uf { get; set; }
        public string PaisCodigo { get; set; }
        public string PaisNome { get; set; }
        public decimal? Valor { get; set; }
        public DateTime? DataCancelamento { get; set; }
        public string Status { get; set; }
        public int CodNatOp { get; set; }
        public int? NumeroParcelas { get; set; }
        public string DescricaoFormPag { get; set; }
    }
}
