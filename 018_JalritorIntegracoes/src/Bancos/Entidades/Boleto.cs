/*
 * Carries every value for one boleto as a plain mutable object, with no constructor, validation or
 * logic, so each property holds only what a caller assigns. Unset members keep their type
 * defaults: null for strings and the Cliente reference, 0 for numbers, DateTime.MinValue for
 * dates, and the zero value for each enum. Related values, such as a type enum and its percentage
 * and amount, are stored side by side, and nothing here keeps them consistent.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using System;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class Boleto
    {
        public int NumeroAgencia { get; set; }
        /// <summary>
        /// Reference to a separate Cliente object; it stays null until assigned, so any code
        /// reading its members must set it first.
        /// </summary>
        public Cliente Cliente { get; set; }        
        public int CodFinanceiroTitulos { get; set; }
        public string NumeroFinanceiroTitulos { get; set; }        
        public string NossoNumero { get; set; }
        public decimal Abatimento { get; set; }
        public decimal Valor { get; set; }
        public int NumeroDiasProtesto { get; set; }
        public int NumeroConvenio { get; set; }
        public int NumeroCarteira { get; set; }
        public int NumeroVariacaoCarteira { get; set; }
        public int CodigoModalidade { get; set; }
        /// <summary>
        /// DataEmissao, DataVencimento and the other DateTime members here are non-nullable, so an
        /// unset date reads as DateTime.MinValue rather than null.
        /// </summary>
        public DateTime DataEmissao { get; set; }
        public DateTime DataVencimento { get; set; }
        public string CodigoAceite { get; set; }
        public TipoTitulo CodigoTipoTitulo { get; set; }
        public string IndicadorPermissaoRecebimentoParcial { get; set; }
        public string IndicadorAceiteTituloVencido { get; set; }
        public int NumeroDiasLimiteRecebimento { get; set; }
        public string DescricaoTipoTitulo { get; set; }
        public string CampoUtilizacaoBeneficiario { get; set; }
        public string MensagemBloquetoOcorrencia { get; set; }
        /// <summary>
        /// Discount, late interest and fine each follow the same pattern: an enum kind plus
        /// separate percentage and value members, with DataExpiracaoDesconto, DataMulta and
        /// DataJurosMora as their dates; nothing here derives one from another.
        /// </summary>
        public TipoDeDesconto TipoDesconto { get; set; }
        public DateTime DataExpiracaoDesconto { get; set; }
        public decimal PorcentagemDesconto { get; set; }
        public decimal ValorDesconto { get; set; }
        public TipoDeJurosMora TipoJurosMora { get; set; }
        public decimal PorcentagemJurosMora { get; set; }
        public decimal ValorJurosMora { get; set; }
        public TipoDeMulta TipoMulta { get; set; }
        public DateTime DataMulta { get; set; }
        public decimal PorcentagemMulta { get; set; }
        public decimal ValorMulta { get; set; }
        public int NumeroDiasNegativacao { get; set; }
        public OrgaoNegativador OrgaoNegativador { get; set; }
        public string IndicadorPix { get; set; }
        public string LinhaDigitavel { get; set; }
        public string CodigoBarras { get; set; }
        public string QRCodePIX { get; set; }
        /// <summary>
        /// Members from here to TelefoneAvalista describe the avalista independently of Cliente;
        /// TipoPessoaAvalista is an enum, while CNPJCPFAvalista holds the document number as a
        /// string.
        /// </summary>
        public string NomeAvalista { get; set; }
        public string NomeFantasiaAvalista { get; set; }
        public TipoDePessoa TipoPessoaAvalista { get; set; }
        public string CNPJCPFAvalista { get; set; }
        public string EnderecoAvalista { get; set; }
        public string BairroAvalista { get; set; }
        public string CepAvalista { get; set; }
        public string CidadeAvalista { get; set; }
        public string EstadoAvalista { get; set; }
        public string NumeroAvalista { get; set; }
        public string TelefoneAvalista { get; set; }
        /// <summary>
        /// Beneficiary data is likewise a flat set of strings plus one enum; CepBeneficiario and
        /// NumeroBeneficiario are strings, unlike Cliente.EnderecoNumero, which is an int.
        /// </summary>
        public string NomeBeneficiario { get; set; }
        public TipoDePessoa TipoPessoaBeneficiario { get; set; }
        public string CNPJBeneficiario { get; set; }
        public string EnderecoBeneficiario { get; set; }
        public string BairroBeneficiario { get; set; }
        public string CepBeneficiario { get; set; }
        public string CidadeBeneficiario { get; set; }
        public string EstadoBeneficiario { get; set; }
        public string NumeroBeneficiario { get; set; }
        public string IDBoletoAPI { get; set; }
        public decimal ValorAbatimento { get; set; }
        public int CodigoProtesto { get; set; }
        public int Emitente { get; set; }
        public DateTime DataJurosMora { get; set; }
        public string NumeroContaCorrente { get; set; }
        public int NumeroParcela { get; set; }
        public int CodigoNegativacao { get; set; }
        public int CarteiraCobranca { get; set; }
        public String DadosRequisicaoAPI { get; set; }
    }
}
