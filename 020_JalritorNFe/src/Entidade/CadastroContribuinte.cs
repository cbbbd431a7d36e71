namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Registry lookup request and result in one object. A new instance has TpConsulta set to IE,
    /// the enum's first member, so a CNPJ or CPF lookup must set it explicitly and fill the
    /// matching Cnpj, Cpf or Ie field. cStatus and xMotivo hold the reply status. Unset int fields
    /// read as 0, and dates stay null when none was given.
    /// </summary>
    public class CadastroContribuinte : IEntidade
    {
        /// <summary>
        /// Código do status da resposta.
        /// </summary>
        public int cStatus { get; set; }

        /// <summary>
        /// Descrição do status da resposta.
        /// </summary>
        public string xMotivo { get; set; }

        /// <summary>
        /// Tipo de consulta que será usado.
        /// </summary>
        public TipoConsulta TpConsulta { get; set; }
        
        /// <summary>
        /// enum para tipo de consultas que podem ser realizadas.
        /// </summary>
        public enum TipoConsulta
        {
            /// <summary>
            /// Consulta pela Inscrição Estadual.
            /// </summary>
            IE,
            /// <summary>
            /// Consulta pelo CNPJ
            /// </summary>
            CNPJ,
            /// <summary>
            /// Consulta pelo CPF
            /// </summary>
            CPF

        }

        /// <summary>
        /// CNPJ da pessoa jurídica
        /// </summary>
        public string Cnpj { get; set; }
        
        /// <summary>
        /// Cpf da pessoa Física
        /// </summary>
        public string Cpf { get; set; }
        
        /// <summary>
        /// Inscrição Estadual de Contribuinte.
        /// </summary>
        public string Ie { get; set; }
        
        /// <summary>
        /// Nome ou razão social do contribuinte.
        /// </summary>
        public string RazaoSocial { get; set; }
        
        /// <summary>
        /// Nome do contribuinte.
        /// </summary>
        public string NomeFantasia { get; set; }
        
        /// <summary>
        /// Sigla da unidade da federação da resposta.
        /// </summary>
        public string SiglaUF { get; set; }
        
        /// <summary>
        /// Código da unidade da federação.
        /// </summary>
        public int CodUF { get; set; }

        /// <summary>
        /// Logradouro.
        /// </summary>
        public string Logradouro { get; set; }

        /// <summary>
        /// Número.
        /// </summary>
        public string Numero { get; set; }

        /// <summary>
        /// Complemento.
        /// </summary>
        public string Complemento { get; set; }
        
        /// <summary>
        /// Bairro.
        /// </summary>
        public string Bairro { get; set; }
        
        /// <summary>
        /// Código do município.
        /// </summary>
        public string CodMunicipio { get; set; }
        
        /// <summary>
        /// Nome do município.
        /// </summary>
        public string NomeMunicipio { get; set; }

        /// <summary>
        /// CEP.
        /// </summary>
        public string Cep { get; set; }
        
        /// <summary>
        /// Código da situação do contribuinte na SEFAZ.
        /// </summary>
        public int CodSituacao { get; set; }

        /// <summary>
        /// Indicador de credenciamento da empresa para emissão de NFE.
        /// </summary>
        public int IndCredNFe { get; set; }

        /// <summary>
        /// Indicador de credenciamento da empresa para emissão de CTe.
        /// </summary>
        public int IndCredCTe { get; set; }

        /// <summary>
        /// Ano de regime de apuração do ICMS.
        /// </summary>
        public string RegimeApuracao { get; set; }

        /// <summary>
        /// CNAE principal da empresa.
        /// </summary>
        public string Cnae { get; set; }

        /// <summary>
        /// Data de inicio de atividade no formato: AAAA-MM-DD.
        /// </summary>
        public  System.DateTime? DataIniAtividade { get; set; }

        /// <summary>
        /// Data de situação do contribuinte no formato: AAAA-MM-DD.
        /// </summary>
        public System.DateTime? DataUltSituacao { get; set; }

        /// <summary>
        /// Data de baixa do contribuinte no formato: AAAA-MM-DD.
        /// </summary>
        public  System.DateTime? DataBaixa { get; set; }
        
        /// <summary>
        /// Inscrição estadual de contribuinte único.
        /// </summary>
        public string IeUnica { get; set; }

        /// <summary>
        /// Inscrição estadual atual.
        /// </summary>
        public string IeAtual { get; set; }

        /// <summary>
        /// Defaults to false when not set.
        /// </summary>
        public bool TransmitirNFe4_00 { get; set; }
    }
}
