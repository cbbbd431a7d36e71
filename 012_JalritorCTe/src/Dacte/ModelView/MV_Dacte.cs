/*
 * Plain data holders with no behaviour. MV_Dacte carries one document's header, parties, cargo,
 * charges and ICMS values. The three smaller classes hold row-shaped values (other documents, NF
 * data, NF-e keys) that a consumer can keep in lists next to it. Almost every value is a string,
 * so numbers, dates and CNPJ/CPF must already be formatted by whoever fills them; nothing here
 * converts or validates.
 */
namespace Jalritor.CT_e.Dacte.ModelView
{
    /// <summary>
    /// One instance per document. It has no collections, so repeating items such as notes go in the
    /// separate row classes below.
    /// </summary>
    public class MV_Dacte
    {
        /// <summary>
        /// The only integer besides the byte array. Every other field is display text.
        /// </summary>
        public int CodCTe { get; set; }
        public string Logo { get; set; }
        /// <summary>
        /// The QR code travels as raw image bytes, while Logo is a string.
        /// </summary>
        public byte[] ImagemQRCode { get; set; }

        public string RazaoSocial { get; set; }

        public string OutrosDados { get; set; }

        public string Modal { get; set; }
        public string Modelo { get; set; }
        public string Serie { get; set; }
        public string Numero { get; set; }
        public string DataHoraEmissao { get; set; }
        /// <summary>
        /// The barcode text and the access key are separate fields, so each can be filled with its
        /// own formatting.
        /// </summary>
        public string CodigoBarra { get; set; }
        public string ChaveAcesso { get; set; }
        public string ProtocoloAutorizacaoUso { get; set; }
        public string TipoCTe { get; set; }
        public string TipoServico { get; set; }
        public string TomadorServico { get; set; }
        public string Globalizado { get; set; }
        public string CFOP { get; set; }
        public string InicioPrestacao { get; set; }
        public string TerminoPrestacao { get; set; }
        public string Observacoes { get; set; }
        public string RNTC { get; set; }
        public string CIOT { get; set; }
        public string DataPrevisaoEntrega { get; set; }
        public string FaturaDuplicatas { get; set; }

        /// <summary>
        /// The Rem_, Dest_, Exp_, Rec_ and Toma_ blocks share the same ten fields in the same
        /// order. Code that fills one party can be mirrored for the others. CNPJ and CPF share a
        /// single field per party.
        /// </summary>
        public string Rem_RazaoSocial { get; set; }
        public string Rem_Endereco { get; set; }
        public string Rem_Bairro { get; set; }
        public string Rem_Cidade { get; set; }
        public string Rem_CEP { get; set; }
        public string Rem_CNPJCPF { get; set; }
        public string Rem_IE { get; set; }
        public string Rem_UF { get; set; }
        public string Rem_Pais { get; set; }
        public string Rem_Fone { get; set; }

        public string Dest_RazaoSocial { get; set; }
        public string Dest_Endereco { get; set; }
        public string Dest_Bairro { get; set; }
        public string Dest_Cidade { get; set; }
        public string Dest_CEP { get; set; }
        public string Dest_CNPJCPF { get; set; }
        public string Dest_IE { get; set; }
        public string Dest_UF { get; set; }
        public string Dest_Pais { get; set; }
        public string Dest_Fone { get; set; }

        public string Exp_RazaoSocial { get; set; }
        public string Exp_Endereco { get; set; }
        public string Exp_Bairro { get; set; }
        public string Exp_Cidade { get; set; }
        public string Exp_CEP { get; set; }
        public string Exp_CNPJCPF { get; set; }
        public string Exp_IE { get; set; }
        public string Exp_UF { get; set; }
        public string Exp_Pais { get; set; }
        public string Exp_Fone { get; set; }

        public string Rec_RazaoSocial { get; set; }
        public string Rec_Endereco { get; set; }
        public string Rec_Bairro { get; set; }
        public string Rec_Cidade { get; set; }
        public string Rec_CEP { get; set; }
        public string Rec_CNPJCPF { get; set; }
        public string Rec_IE { get; set; }
        public string Rec_UF { get; set; }
        public string Rec_Pais { get; set; }
        public string Rec_Fone { get; set; }

        public string Toma_RazaoSocial { get; set; }
        public string Toma_Endereco { get; set; }
        public string Toma_Bairro { get; set; }
        public string Toma_Cidade { get; set; }
        public string Toma_CEP { get; set; }
        public string Toma_CNPJCPF { get; set; }
        public string Toma_IE { get; set; }
        public string Toma_UF { get; set; }
        public string Toma_Pais { get; set; }
        public string Toma_Fone { get; set; }

        /// <summary>
        /// Cargo quantities have five fixed numbered slots. A sixth quantity has nowhere to go
        /// without a new property.
        /// </summary>
        public string Car_Produto { get; set; }
        public string Car_OutrasCaracteristicas { get; set; }
        public string Car_ValorCarga { get; set; }
        public string Car_QuantidadeUnidade1 { get; set; }
        public string Car_QuantidadeUnidade2 { get; set; }
        public string Car_QuantidadeUnidade3 { get; set; }
        public string Car_QuantidadeUnidade4 { get; set; }
        public string Car_QuantidadeUnidade5 { get; set; }

        /// <summary>
        /// Besides the freight line, these fields hold the totals for the whole service and for the
        /// amount to be received.
        /// </summary>
        public string Frete_Descricao { get; set; }
        public string Frete_Valor { get; set; }
        public string Frete_ValorTotalServico { get; set; }
        public string Frete_ValorReceber { get; set; }

        /// <summary>
        /// The toll line plus seven numbered components are fixed description/value pairs. Unused
        /// slots are simply left unset, and an eighth component would need new properties.
        /// </summary>
        public string Pedagio_Descricao { get; set; }
        public string Pedagio_Valor { get; set; }
        public string ComponenteValorPrestacao1_Descricao { get; set; }
        public string ComponenteValorPrestacao1_Valor { get; set; }
        public string ComponenteValorPrestacao2_Descricao { get; set; }
        public string ComponenteValorPrestacao2_Valor { get; set; }
        public string ComponenteValorPrestacao3_Descricao { get; set; }
        public string ComponenteValorPrestacao3_Valor { get; set; }
        public string ComponenteValorPrestacao4_Descricao { get; set; }
        public string ComponenteValorPrestacao4_Valor { get; set; }
        public string ComponenteValorPrestacao5_Descricao { get; set; }
        public string ComponenteValorPrestacao5_Valor { get; set; }
        public string ComponenteValorPrestacao6_Descricao { get; set; }
        public string ComponenteValorPrestacao6_Valor { get; set; }
        public string ComponenteValorPrestacao7_Descricao { get; set; }
        public string ComponenteValorPrestacao7_Valor { get; set; }

        /// <summary>
        /// The ICMS figures are text like everything else, so the rate and the base reduction
        /// arrive already formatted, percent or not.
        /// </summary>
        public string Icms_SituacaoTributaria { get; set; }
        public string Icms_BaseCalculo { get; set; }
        public string Icms_Aliquota { get; set; }
        public string Icms_Valor { get; set; }
        public string Icms_PercentualReducaoBaseCalculo { get; set; }
        public string Icms_ValorST { get; set; }
    }
    /// <summary>
    /// One row per other document. Its five string fields mirror a simple listing line.
    /// </summary>
    public class MV_DacteOutrosDocumentos
    {
        public string TipoDocumento { get; set; }
        public string Decricao { get; set; }
        public string Numero { get; set; }
        public string DataEmissao { get; set; }
        public string ValorDocumento { get; set; }
    }
    /// <summary>
    /// One row per note. It holds the note's identification, its ICMS and ICMS ST amounts, the
    /// product and note totals, CFOP and weight, all as text.
    /// </summary>
    public class MV_DacteNF
    {
        public string Modelo { get; set; }
        public string Serie { get; set; }
        public string Numero { get; set; }
        public string DataEmissao { get; set; }

        public string ValorBaseCalculoICMS { get; set; }
        public string ValorICMS { get; set; }
        public string BaseCalculoICMSST { get; set; }
        public string ValorICMSST { get; set; }
        public string ValorProdutos { get; set; }

        public string ValorNota { get; set; }
        public string CFOP { get; set; }
        public string Peso { get; set; }
    }
    /// <summary>
    /// Each instance holds two document/key pairs. Filled in pairs, five keys take three instances,
    /// and the last one leaves its second pair unset.
    /// </summary>
    public class MV_DacteNFe
    {
        public string TipoDocumento { get; set; }
        public string NFeID { get; set; }

        public string TipoDocumento2 { get; set; }
        public string NFeID2 { get; set; }
    }
}
