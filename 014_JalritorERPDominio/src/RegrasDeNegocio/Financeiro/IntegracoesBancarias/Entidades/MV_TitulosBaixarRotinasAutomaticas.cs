/*
 * Plain data holders for bank integration: a batch of titles to settle with its occurrence text,
 * the per-title settlement data, the filters and options one run takes, and the identifying data
 * of a bank file. The only behavior is the list created in the first constructor.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades
{
    public class MV_TitulosBaixarRotinasAutomaticas
    {
        /// <summary>
        /// The list starts empty rather than null, so callers can Add to it at once; the public
        /// setter can still replace it, even with null.
        /// </summary>
        public MV_TitulosBaixarRotinasAutomaticas() 
        {
            TitulosBaixar = new List<MV_TitulosBaixar>();
        }

        public string OcorrenciaBaixaTitulo { get; set; }

        public List<MV_TitulosBaixar> TitulosBaixar { get; set; }

    }

    public class MV_TitulosBaixar
    {
        public int CodFinanceiroTitulosRetornos { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public int CodBancosSistema { get; set; }
        public int CodBancosLiquidacao { get; set; }
        public string BancoSistema { get; set; }
        public string BancoRetorno { get; set; }
        public string Agencia { get; set; }
        public string Conta { get; set; }
        public int CodPlanoContasVariacaoPositiva { get; set; }
        public string NumeroTitulo { get; set; }
        public string NossoNumero { get; set; }
        public decimal TaxaBancaria { get; set; }
        public decimal ValorPago { get; set; }
        public decimal Saldo { get; set; }
        public decimal ValorTarifa { get; set; }
        /// <summary>
        /// These dates are strings, not DateTime, so parsing and format checks fall to the code
        /// that reads them.
        /// </summary>
        public string DataPagamento { get; set; }
        public string DataPagamentoBoleto { get; set; }
        public string DataTarifa { get; set; }
        public int IntermediadorPagamentoIDTransacao { get; set; }
        public string TipoRetorno { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public string Fornecedor { get; set; }
        public int BoletosSelecionados { get; set; }
        public string CodigosTitulosRetornos { get; set; }
        public bool Baixa { get; set; }
        public bool Tarifa { get; set; }

    }

    public class MV_Filtros
    {
        public bool FormatoNovo { get; set; }
        public TipoPainelRetornos TipoPainelRetornos { get; set; }
        public TipoPainelCobrancasRetornosManutencao TipoCobrancasRetornosManutencao { get; set; }
        public string DataInicial { get; set; }
        public string DataFinal { get; set; }
        public DateTime DataImportacao { get; set; }
        /// <summary>
        /// IDGuid is nullable, and IDsGuids has no initializer here, so it stays null until
        /// assigned.
        /// </summary>
        public Guid? IDGuid { get; set; }
        public TipoComunicacao TipoComunicacao { get; set; }
        public TipoImportacao TipoImportacao { get; set; }
        public string DescricaoRorinaAutomatica { get; set; }
        /// <summary>
        /// This property holds a System.Web.UI.UpdatePanel, which ties the filter type to ASP.NET
        /// Web Forms and requires a reference to System.Web.
        /// </summary>
        public System.Web.UI.UpdatePanel UpdatePanel { get; set; }
        public string DiretorioArquivo { get; set; }
        public string NomeArquivo { get; set; }
        public int NumeroBancoArquivo { get; set; }
        public TipoDeIntermediadorPagamento TipoDeIntermediadorPagamento { get; set; }
        /// <summary>
        /// TAB_Bancos and CodBancos are separate properties, and nothing in this class keeps them
        /// in step.
        /// </summary>
        public TAB_Bancos TAB_Bancos { get; set; }
        public int CodBancos { get; set; }  
        public int CodEmpresas { get; set; }
        public bool Impressao { get; set; }
        public bool RotinaAutomatica { get; set; }
        public List<string> IDsGuids { get; set; }
    }

    public class MV_RetornosArquivos
    {
        public string NomeArquivo { get; set; }
        public int NumeroBanco { get; set; }
        public string BancoArquivo { get; set; }
        public string Agencia { get; set; }
        public string Conta { get; set; }
        public string Cedente { get; set; }
        public string IDEmpresa { get; set; }
        public int CodBancos { get; set; }
    }
}
