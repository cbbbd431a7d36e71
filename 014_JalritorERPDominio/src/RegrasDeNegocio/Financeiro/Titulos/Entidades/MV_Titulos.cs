/*
 * Carries every column of a financial title, plus an optional list of cost-center rows, as plain
 * settable properties with no logic. GravarTitulos copies each property one by one into a new
 * TAB_FinanceiroTitulos and then saves the cost centers under the title's code. A property added
 * here is not stored unless a matching assignment is added to that copy.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos.Entidades
{
    /// <summary>
    /// Has no constructor, so TitulosCentrosCusto and every other reference or nullable property
    /// starts out null.
    /// </summary>
    public class MV_Titulos
    {
        /// <summary>
        /// A value of 0 tells GravarTitulos to fetch the next code from the repository and write it
        /// back here. After Gravar this object therefore holds the key actually used, even when
        /// validation then fails.
        /// </summary>
        public int Cod { get; set; }
        public string Tipo { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public string Numero { get; set; }
        public Nullable<int> Sequencia { get; set; }
        public Nullable<int> CodFinanceiroTipoDocumentos { get; set; }
        public Nullable<System.DateTime> DataEmissao { get; set; }
        public Nullable<System.DateTime> DataProgramacao { get; set; }
        public Nullable<System.DateTime> DataVencimento { get; set; }
        public Nullable<System.DateTime> DataPagamento { get; set; }
        public Nullable<bool> EmailRecebido { get; set; }
        public Nullable<bool> EmailEnviado { get; set; }
        public Nullable<decimal> Valor { get; set; }
        public Nullable<decimal> ValorPago { get; set; }
        public Nullable<int> CodFinanceiroTitulosSituacao { get; set; }
        public Nullable<int> CodBandeirasCartao { get; set; }
        public string NumeroControleOrigem { get; set; }
        public Nullable<int> CodFinanceiroAdiantamentos { get; set; }
        public Nullable<int> CodVendedores { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public Nullable<int> CodConhecimentosTransporte { get; set; }
        public Nullable<int> CodConhecimentosTransporteOS { get; set; }
        /// <summary>
        /// GravarTitulos copies this as given and sets neither it nor DataCriacao itself, so the
        /// caller fills both.
        /// </summary>
        public Nullable<System.DateTime> DataAlteracao { get; set; }
        public Nullable<System.DateTime> DataCriacao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        /// <summary>
        /// The card fields from here to ValorTaxaCartao have internal setters, so only code in this
        /// assembly can set them, while any caller can read them.
        /// </summary>
        public byte? TipoCartao { get; internal set; }
        public byte? ParcelaCartao { get; internal set; }
        public byte? TotalParcelasCartao { get; internal set; }
        public decimal? ValorTaxaCartao { get; internal set; }
        /// <summary>
        /// Unlike most codes here, this one and CodBancos are plain int, so an unset value reaches
        /// the entity as 0 rather than null.
        /// </summary>
        public int CodPlanoContasTaxaCartao { get; set; }
        public int CodBancos { get; set; }
        public string NossoNumero { get; set; }
        public decimal? Taxa { get; set; }
        public decimal? TaxaBancaria { get; set; }
        public decimal? DescontoPontualidadePercentual { get; set; }
        public decimal? DescontoPontualidadeValor { get; set; }
        public decimal? DescontoAntecipacao { get; set; }
        public decimal? DescontoPontualidade { get; set; }
        public Nullable<int> CodVendedoresAuxiliar { get; set; }
        public Nullable<decimal> ComissaoVendedor { get; set; }
        public Nullable<decimal> ComissaoVendedorAuxiliar { get; set; }
        public Nullable<int> CodHistoricos { get; set; }
        public string ObservacaoHistorico { get; set; }
        public string FormaPagamento { get; set; }
        /// <summary>
        /// Copied as given, like CodUsuariosCriacao; GravarTitulos takes no user from anywhere
        /// else.
        /// </summary>
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosCriacao { get; set; }
        public Nullable<int> CodPlanoContas { get; set; }
        public string Registro { get; set; }
        public Nullable<byte> Boleto { get; set; }
        public Nullable<int> Adiantamento { get; set; }
        public string LinhaDigitavel { get; set; }
        public Nullable<bool> DebitoConta { get; set; }
        public string DCAgencia { get; set; }
        public string DCCOnta { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public Nullable<int> CodContratosGraosCPR { get; set; }
        public Nullable<int> CodContratosGraosCPRBaixas { get; set; }
        public Nullable<int> CodContratosGraos { get; set; }
        public string ArquivoBoletoPDF { get; set; }
        public Nullable<byte> TipoDocumentoLivroCaixaDigitalProdutorRural { get; set; }
        public Nullable<byte> EnviadoBanco { get; set; }
        public string MensagemErroEnvioEmail { get; set; }
        public string CodigoBarras { get; set; }

        /// <summary>
        ///     Preencher na chamada do método antes de passar para a regra de negócio
        ///     Caso não seja preenchido, o título não irá gravar os cetnros de custo e mostrará a faixa com informações
        ///     incompletas.
        /// </summary>
        public List<MV_TitulosCentrosCusto> TitulosCentrosCusto { get; set; }
    }
}
