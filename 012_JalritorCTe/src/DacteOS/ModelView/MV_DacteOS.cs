/*
 * Plain string holders for the Dacte OS view. Compared with MV_Dacte they keep only the taker
 * party and have no sender, recipient or cargo blocks. Instead they add a service description and
 * quantity, insurance data, and vehicle and owner registration. Only CodCTeOS and the QR code
 * bytes are not strings, so every amount and date must be formatted before it is assigned.
 */
namespace Jalritor.CT_e.DacteOS.ModelView
{
    public class MV_DacteOS
    {
        public int CodCTeOS { get; set; }
        public string Logo { get; set; }
        public byte[] ImagemQRCode { get; set; }

        public string RazaoSocial { get; set; }

        public string OutrosDados { get; set; }

        public string Modal { get; set; }
        public string Modelo { get; set; }
        public string Serie { get; set; }
        public string Numero { get; set; }
        public string DataHoraEmissao { get; set; }
        public string CodigoBarra { get; set; }
        public string ChaveAcesso { get; set; }
        public string ProtocoloAutorizacaoUso { get; set; }
        public string TipoCTe { get; set; }
        public string TipoServico { get; set; }
        public string CFOP { get; set; }
        public string InicioPrestacao { get; set; }
        public string TerminoPrestacao { get; set; }
        public string Observacoes { get; set; }
        public string FaturaDuplicatas { get; set; }

        /// <summary>
        /// Uses the same ten-field party layout as the Toma_ block in MV_Dacte.
        /// </summary>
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

        public string DescricaoServico { get; set; }
        public string QuantidadeServico { get; set; }

        /// <summary>
        /// Only slot 1 exists here, so a second charge line needs new properties.
        /// </summary>
        public string Frete_Descricao1 { get; set; }
        public string Frete_Valor1 { get; set; }

        public string Frete_ValorTotalServico { get; set; }
        public string Frete_ValorReceber { get; set; }

        public string Icms_SituacaoTributaria { get; set; }
        public string Icms_BaseCalculo { get; set; }
        public string Icms_Aliquota { get; set; }
        public string Icms_Valor { get; set; }
        public string Icms_PercentualReducaoBaseCalculo { get; set; }
        public string Icms_ValorST { get; set; }

        /// <summary>
        /// Insurance data: who is responsible, the insurer name and the policy number.
        /// </summary>
        public string Seg_Responsavel { get; set; }
        public string Seg_NomeSegurador { get; set; }
        public string Seg_NumeroApolice { get; set; }

        public string TAF { get; set; }
        public string NumeroRegistroEstadual { get; set; }
        /// <summary>
        /// The vehicle fields (plate, plate UF, Renavam) are separate from the owner's fields
        /// prefixed VeiPro_.
        /// </summary>
        public string Vei_Placa { get; set; }
        public string Vei_PlacaUF { get; set; }
        public string Vei_Renavam { get; set; }
        public string VeiPro_CNPJCPF { get; set; }
        public string VeiPro_TAF { get; set; }
        public string VeiPro_NumeroRegistroEstadual { get; set; }
    }
}
