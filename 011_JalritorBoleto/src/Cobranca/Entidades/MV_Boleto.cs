using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;

namespace Jalritor.Boleto.Cobranca.Entidades
{
    public class MV_Boleto
    {
        public MV_Boleto()
        {
            this.Protesto = true;
        }

        public Layout LayoutCNAB
        {
            get
            {
                if (this.Layout == string.Empty || this.Layout == null)
                    this.Layout = "240";

                return this.Layout == "240" ? Jalritor.Boleto.Layout.CNAB_240 : Jalritor.Boleto.Layout.CNAB_400;
            }
        }
        
        public int Cod { get; set; } //coluna CODIGO da tabela 

        public int NumeroBanco { get; set; }

        public string DigitoBanco { get; set; }

        public string Agencia { get; set; }   //coluna BOL_AgCodigo  

        public string DigitoAgencia { get; set; }

        public string Conta { get; set; } //coluna BOL_CCCodigo da tabela 

        public string DigitoConta { get; set; }

        public string CodigoCedente { get; set; }

        public string Posto { get; set; }  //campo opcional 

        public string Convenio { get; set; }

        public string Carteira { get; set; }  //coluna BOL_Carteira da tabela 
        
        public int CodigoCarteira { get; set; }

        public Emitente Emitente { get; set; }//objeto 

        public string NumeroDocumento { get; set; } //coluna BOL_Numero da tabela 

        public DateTime DataDocumento { get; set; } //coluna BOL_DataEmissao da tabela
        
        public DateTime DataVencimento { get; set; } //coluna BOL_DataVencimento da tabela 

        public string DataProcessamento { get; set; } //coluna BOL_DataProcessamento da tabela

        public string EspecieDocumento { get; set; } //coluna BOL_EcoCodigo da tabela

        public decimal Valor { get; set; } //coluna BOL_Valor da tabela 

        public bool Protesto { get; set; }

        public int CodigoProtesto { get; set; } //coluna BOL_ProtCodigo da tabela

        public int NumeroDiasProtesto { get; set; } //coluna BOL_ProtNrDias da tabela 

        public int NumeroDiasNegativacao { get; set; } //coluna BOL_NegativNrDias da tabela 

        public int CodigoJurosMora { get; set; }  //coluna BOL_JurMoraCod da tabela

        public decimal JurosMora { get; set; } //coluna BOL_JurMoraPer da tabela

        /// <summary>
        /// Kept separate from JurosMora; this class never derives one from the other.
        /// </summary>
        public decimal ValorJurosMoraDia { get; set; }

        public int CodigoDesconto { get; set; }  //coluna BOL_DscCod da tabela 

        public string MensagemDesconto { get; set; } //coluna BOL_DscMsg da tabela 

        public decimal DescontoPontualidadeValor { get; set; }  //coluna BOL_DscValor da tabela 

        public decimal DescontoPontualidadePercentual { get; set; }

        public decimal DescontoAntecipacao { get; set; } //coluna BOL_DscValor2 da tabela 

        public decimal Multa { get; set; }

        public string Aceite { get; set; }

        public decimal ValorAbatimento { get; set; }

        public string ParametroMovimento { get; set; }

        public string Cooperativa { get; set; }

        public string VersaoLayout { get; set; }

        public string Layout { get; set; }  //coluna LayoutBanco da tabela

        public CaixaLayout CaixaLayout { get; set; }

        public string NossoNumero { get; set; } //coluna BOL_NossoNumero da tabela

        public string LinhaDigitavel { get; set; } //coluna BOL_LinhaDigitavel da tabela

        public string CodigoBarras { get; set; }

        public string Mensagem { get; set; } //coluna BOL_Mensagem da tabela

        public string Mensagem2 { get; set; }  //coluna BOL_Mensagem2 da tabela 

        public string MensagemBanco { get; set; } //coluna BOL_MensagemBancoRetorno da tabela 

        public string MensagemRetorno { get; set; } //coluna BOL_ManifestoRetorno da tabela

        public IntermediadorPagamento IntermediadorPagamento { get; set; } //coluna BOL_TInID da tabela

        public int BancoVinculado { get; set; } //coluna BOL_BancoVinculado da tabela

        public string CarteiraBancoVinculado { get; set; } //coluna BOL_CarteiraVinculado da tabela

        public string CodigoCedenteBancoVinculado { get; set; } //coluna BOL_CodigoCedenteVinculado da tabela

        public string AgenciaBancoVinculado { get; set; } //coluna BOL_AgenciaVinculado da tabela

        public string ContaFaturizacao { get; set; } //coluna BOL_ContaFaturizacao da tabela

        public int DiasLimitePagamento { get; set; } //coluna BOL_DiasLimitePagamento da tabela

        public string AbreviaturaArquivo { get; set; }

        public string CodigoOperacao { get; set; } //coluna BOL_COCodigoOperacao da tabela

        public string NFeID { get; set; } //coluna BOL_NF_ChaveAcesso da tabela

        public string Modelo { get; set; } //coluna BOL_Modelo da tabela

        public long NumeroNota { get; set; } //coluna BOL_NumeroNota da tabela
        
        public decimal ValorContabilNota { get; set; } //coluna BOL_ValorContabilNota da tabela

        public DateTime DataEmissaoNota { get; set; } //coluna BOL_NF_DataEmissao da tabela

        public string NumeroRemessaRetorno { get; set; } //coluna BOL_NumeroRemessaRetorno da tabela

        public DateTime DataGravacaoRemessaRetorno { get; set; } //coluna BOL_DataGravacaoRemessaRetorno da tabela

        public int TipoArquivo { get; set; }

        public bool ContaTitulosDescontados { get; set; } //coluna BOL_ContasTitulosDescontados da tabela

        public int CodigoNegativacao { get; set; } //coluna BOL_NegativCodigo da tabela

        public string CampoBancoSequenciaArquivo { get; set; } //coluna BOL_CampoBancoSequenciaArquivo da tabela

        /// <summary>
        /// Only a flag; it has no effect inside this class.
        /// </summary>
        public bool GerarChaveAcessoNFeArquivoRemessa { get; set; }

        public string VersaoLayoutLote { get; set; } //coluna BOL_LO_VersaoLayout da tabela

        /// <summary>
        /// Nullable so that a customer with no PulsarPay link holds null rather than zero.
        /// </summary>
        public int? CodigoClientePulsarPay { get; set; }

        public int? CodClienteEmpresaPulsarPay { get; set; }

        public DateTime? DataUltimaIntegracaoPulsarPay { get; set; }

        public bool ClienteIntegradoPulsarPay { get; set; }

        public int IntermediadorPagamentoIDBoleto { get; set; }

        public string IntermediadorPagamentoLinkBoleto { get; set; }

        public string IntermediadorPagamentoToken { get; set; }

        public string IntermediadorPagamentoTokenAPI { get; set; }

        public string IntermediadorPagamentoSenha { get; set; }

        public int IntermediadorPagamentoIDCarteira { get; set; }

        public bool IntermediadorPagamentoTipoAmbiente { get; set; }

        public string IntermediadorContaCedenteNomenclatura { get; set; }

        public int IntermediadorNumeroBancoNomenclatura { get; set; }

        public int NumeroBancoNomenclaturaFinnet 
        { 
            get
            {
                if (this.IntermediadorNumeroBancoNomenclatura == 0)
                    return this.NumeroBanco;
                else
                    return this.IntermediadorNumeroBancoNomenclatura;
            }
        }

        public string ContaCedenteNomenclaturaFinnet
        {
            get
            {
                if (string.IsNullOrWhiteSpace(this.IntermediadorContaCedenteNomenclatura))
                   return $"{this.Conta}{this.DigitoConta}";
                else
                    return this.IntermediadorContaCedenteNomenclatura;
            }
        }

        public string Emi_RazaoSocial { get; set; }

        public string Emi_CNPJ { get; set; }

        public string Emi_Cidade { get; set; }

        public string Emi_Estado { get; set; }

        public string Emi_Endereco { get; set; }

        public string Emi_Numero { get; set; }

        public string Emi_Complemento { get; set; }

        public string Emi_Bairro { get; set; }

        public string Emi_CEP { get; set; }

        public string Emi_ID { get; set; }

        public int Cli_Cod { get; set; }

        public string Cli_NomeRazaoSocial { get; set; }

        public string Cli_CPFCNPJ { get; set; }

        public bool Cli_TipoPessoa { get; set; }

        public string Cli_Cidade { get; set; }

        public int Cli_CodCidadeIBGE { get; set; }

        public DateTime Cli_DataNascimento { get; set; }

        public DateTime Cli_DataUltimaAlteracao { get; set; }

        public string Cli_Email { get; set; }

        public string Cli_Estado { get; set; }

        public string Cli_Endereco { get; set; }

        public string Cli_Numero { get; set; }

        public string Cli_Complemento { get; set; }

        public string Cli_Bairro { get; set; }

        public string Cli_CEP { get; set; }

        public string Cli_Telefone { get; set; }

        public string Aval_NomeRazaoSocial { get; set; }

        public string Aval_CPFCNPJ { get; set; }

        public string Aval_Endereco { get; set; }

        public string Aval_Numero { get; set; }

        public string Aval_Cidade { get; set; }

        public string Aval_Estado { get; set; }

        public string Aval_CEP { get; set; }

        /// <summary>
        /// Defaults to true, so a new slip counts as registered unless a caller clears it.
        /// </summary>
        public bool Registro { get; set; } = true;

    }
}
