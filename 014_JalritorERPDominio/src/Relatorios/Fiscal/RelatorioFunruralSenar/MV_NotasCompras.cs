/*
 * A plain property bag for one purchase note of the Funrural/Senar report; it computes nothing
 * itself.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    /// <summary>
    /// One purchase note of the Funrural/Senar report, read by RetornaNotasCompras' SQL: each
    /// property takes the column of the same name. The state funds (FETHAB, IMAFIR, FUNDEMS,
    /// FUNDERSUL, IAGRO, FUNDEINFRA, CDO) come only when the filter asks for them.
    /// </summary>
    public class MV_NotasCompras
    {
        /// <summary>
        /// The note number is typed long while the codes are int, so it can hold numbers beyond the
        /// int range.
        /// </summary>
        public long NumeroNota { get; set; }
        public int CodNotas { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        public string CNPJCPF { get; set; }
        public string Emitente { get; set; }
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// Nullable, unlike the tax values below, so a note without a products value keeps null
        /// instead of zero, and sums over it must handle null.
        /// </summary>
        public decimal? ValorProdutos { get; set; }
        public decimal Funrural { get; set; }
        public decimal Senar { get; set; }
        public decimal FETHAB { get; set; }
        public decimal IMAFIR { get; set; }
        public decimal FUNDEMS { get; set; }
        public decimal FUNDERSUL { get; set; }
        public decimal IAGRO { get; set; }
        public decimal FUNDEINFRA { get; set; }
        public decimal CDO { get; set; }
        public decimal ValorFunruralSenar { get; set; }
        public decimal ValorLiquido { get; set; }
        public decimal ValorContabil { get; set; }
        /// <summary>
        /// The fiscal code and city keys are nullable, so a note without one keeps null here.
        /// </summary>
        public int? CodCodigosFiscais { get; set; }
        /// <summary>
        /// The suspended value and its base are nullable too, so a note with no suspension may hold
        /// null rather than zero.
        /// </summary>
        public decimal? ValorSuspenso { get; set; }
        public decimal? BaseSuspenso { get; set; }
        public decimal AliquotaFunruralPessoaFisica { get; set; }
        public int? CodCidades { get; set; }
        public string CidadeDescricao { get; set; }
        /// <summary>
        /// The combined base and value sit beside the pairs for the full rate and for Senar alone;
        /// nothing in this class keeps them consistent, so whatever fills them must.
        /// </summary>
        public decimal BaseFunruralSenar { get; set; }
        public decimal BaseIntegral { get; set; }
        public decimal ValorFunruralIntegral { get; set; }
        public decimal ValorSenarIntegral { get; set; }
        public decimal BaseSomenteSenar { get; set; }
        public decimal ValorSomenteSenar { get; set; }
        public string Observacao { get; set; }
        public string NumeroCAEPF { get; set; }
        public int TipoTributacaoContribuicaoPrevidenciaria { get; set; }
        public int IndicativoAquisicaoProdutorRural { get; set; }
    }
}
