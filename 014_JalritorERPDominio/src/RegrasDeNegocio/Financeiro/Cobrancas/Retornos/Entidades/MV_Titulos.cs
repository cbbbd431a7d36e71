using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Entidades
{
    /// <summary>
    /// View-Model para Títulos 
    /// </summary>
    public class MV_Titulos
    {
        /// <summary>
        /// Campo cod
        /// </summary>     
        public int CodFinanceiroTitulosCobrancasRetornos { get; set; }

        /// <summary>
        /// Campo cod
        /// </summary>     
        public int CodFinanceiroTitulos { get; set; }

        /// <summary>
        /// Campo cod.
        /// </summary>     
        public int CodEmpresas { get; set; }

        /// <summary>
        /// Campo baixa.
        /// </summary>     
        public bool Baixa { get; set; }

        /// <summary>
        /// Campo tarifa.
        /// </summary>     
        public bool Tarifa { get; set; }
        
        /// <summary>
        /// Campo cod.
        /// </summary>     
        public int CodBancos { get; set; }

        /// <summary>
        /// Campo numero banco.
        /// </summary>     
        public int NumeroBanco { get; set; }

        /// <summary>
        /// Campo numero banco arquivo.
        /// </summary>     
        public int NumeroBancoArquivo { get; set; }

        /// <summary>
        /// Campo cod.
        /// </summary>     
        public int? CodClientes { get; set; }

        /// <summary>
        /// Campo cliente.
        /// </summary>     
        public string Cliente { get; set; }

        /// <summary>
        /// Campo codTipoDocumento.
        /// </summary>     
        public int CodFinanceiroTipoDocumentos { get; set; }

        /// <summary>
        /// Campo codPlanoContasVariacaoPositiva.
        /// </summary>     
        public int CodPlanoContasVariacaoPositiva { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataCredito { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataEmissao { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime DataImportacao { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataOcorrencia { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataPagamento { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataPagamentoBoleto { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataTarifa { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataVencimento { get; set; }

        /// <summary>
        /// Campo data
        /// </summary>   
        public DateTime? DataFiltro { get; set; }

        /// <summary>
        /// Campo desconto.
        /// </summary>     
        public decimal Desconto { get; set; }

        /// <summary>
        /// Campo IDGuid.
        /// </summary>     
        public string IDGuid { get; set; }

        /// <summary>
        /// Campo IDTransacaoPix.
        /// </summary>     
        public string IDTransacaoPix { get; set; }

        /// <summary>
        /// Campo IntermediadorPagamentoIDTransacao.
        /// </summary>     
        public int IntermediadorPagamentoIDTransacao { get; set; }

        /// <summary>
        /// Campo juros.
        /// </summary>     
        public decimal Juros { get; set; }

        /// <summary>
        /// Campo Link.
        /// </summary>     
        public string Link { get; set; }

        /// <summary>
        /// Campo multa.
        /// </summary>     
        public decimal Multa { get; set; }

        /// <summary>
        /// Campo nomeArquivo.
        /// </summary>     
        public string NomeArquivo { get; set; }

        /// <summary>
        /// Campo nossoNumero.
        /// </summary>
        public string NossoNumero { get; set; }

        /// <summary>
        /// Campo numero.
        /// </summary>
        public string Numero { get; set; }

        /// <summary>
        /// Campo NumeroImpressao.
        /// </summary>
        public string NumeroImpressao { get; set; }

        /// <summary>
        /// Campo ocorrencia.
        /// </summary>
        public string OcorrenciaCodigoRetorno { get; set; }

        /// <summary>
        /// OcorrenciaCodigoMotivo.
        /// </summary>
        public string OcorrenciaCodigoMotivo { get; set; }

        /// <summary>
        /// Campo Layout.
        /// </summary>     
        public Jalritor.Boleto.Layout Layout { get; set; }

        /// <summary>
        /// Campo PermiteLancar.
        /// </summary>     
        public bool PermiteLancar { get; set; }

        /// <summary>
        /// Campo saldo.
        /// </summary>     
        public decimal Saldo { get; set; }

        /// <summary>
        /// Campo situacaoAbreviatura.
        /// </summary>
        public string SituacaoAbreviatura { get; set; }

        /// <summary>
        /// Campo situacaoDescricao.
        /// </summary>
        public string SituacaoDescricao { get; set; }

        /// <summary>
        /// Campo status.
        /// </summary>
        public string Status { get; set; }

        /// <summary>
        /// Campo taxa bancaria.
        /// </summary>
        public decimal TaxaBancaria { get; set; }

        /// <summary>
        /// Campo tipo retorno.
        /// </summary>
        public string TipoRetorno { get; set; }

        /// <summary>
        /// Campo valor.
        /// </summary>     
        public decimal Valor { get; set; }

        /// <summary>
        /// Campo valor pago.
        /// </summary>     
        public decimal ValorPago { get; set; }
        
        /// <summary>
        /// Campo ValorPagoBoleto.
        /// </summary>     
        public decimal ValorPagoBoleto { get; set; }
        
        /// <summary>
        /// Campo valor recebido.
        /// </summary>     
        public decimal ValorRecebido { get; set; }

        /// <summary>
        /// Campo ValorRecebidoTitulo.
        /// </summary>     
        public decimal ValorRecebidoTitulo { get; set; }

        /// <summary>
        /// Campo valor tarifa.
        /// </summary>     
        public decimal ValorTarifa { get; set; }

        /// <summary>
        /// Campo valorCorrigido.
        /// </summary>     
        public decimal ValorCorrigido { get; set; }

        /// <summary>
        /// Campo valorTitulo.
        /// </summary>     
        public decimal ValorTitulo { get; set; }

        /// <summary>
        /// Campo EmpresaTitulo.
        /// </summary>     
        public string EmpresaTitulo { get; set; }

        /// <summary>
        /// Campo BancoSistema.
        /// </summary>     
        public string BancoSistema { get; set; }

        /// <summary>
        /// Campo BancoRetorno.
        /// </summary>     
        public string BancoRetorno => Util.UI.BancoHelper.RetornaDescricaoBancoEnumerado(this.NumeroBancoArquivo);

        /// <summary>
        /// Campo AgenciaBancoSistema.
        /// </summary>     
        public string AgenciaBancoSistema { get; set; }

        /// <summary>
        /// Campo ContaBancoSistema.
        /// </summary>     
        public string ContaBancoSistema { get; set; }

        /// <summary>
        /// Campo EmpresaSequenciaRecibo
        /// </summary>     
        public int EmpresaSequenciaRecibo { get; set; }

        /// <summary>
        /// Campo Cor
        /// </summary>     
        public string Cor { get; set; }

        /// <summary>
        /// Campo Ocorrencia
        /// </summary>     
        public string Ocorrencia
        {
            // Recomputed on every read and never cached. The result follows the current
            // OcorrenciaCodigoRetorno, OcorrenciaCodigoMotivo, NumeroBanco, Layout and
            // TipoRetorno, so changing any of them changes the displayed text. NumeroBanco is 0
            // until it is set, and that value goes straight to the description lookup.
            get
            {
                // Either code being non-blank is enough to build a description. The other code is
                // passed as it is, even if null or blank, so DescricaoMovimentoRetorno has to cope
                // with one missing code. The last argument is always an empty string.
                if (!string.IsNullOrWhiteSpace(this.OcorrenciaCodigoRetorno) || !string.IsNullOrWhiteSpace(this.OcorrenciaCodigoMotivo))
                    return (Jalritor.Boleto.Cobranca.UtilBoleto.FuncoesHelper.DescricaoMovimentoRetorno(this.OcorrenciaCodigoRetorno, this.OcorrenciaCodigoMotivo, this.NumeroBanco, this.Layout, ""));
                
                // Used only when both codes are null, empty or whitespace. The text then comes
                // from TipoRetorno unchanged and is null when TipoRetorno is null.
                return this.TipoRetorno;
            }
        }
    }
}
