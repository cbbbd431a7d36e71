using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades
{
    /// <summary>
    /// Classes com filtros que pode passar para o método de consulta
    /// </summary>
    public class FiltrosTitulos
    {
        /// <summary>
        /// Both lists start empty, not null, so callers can add companies or check Count without a
        /// null test; an empty list holds no selected company.
        /// </summary>
        public FiltrosTitulos()
        {
            CodEmpresas = new List<int>();
            Empresas = new List<string>();
        }

        /// <summary>
        /// Obtem ou define os códigos das empresas
        /// </summary>
        public List<int> CodEmpresas { get; set; }

        /// <summary>
        /// Obtem ou define as empresas
        /// </summary>
        public List<string> Empresas { get; set; }

        /// <summary>
        /// Obtem ou define o código do cliente
        /// </summary>
        public int CodClientes { get; set; }
        
        /// <summary>
        /// Obtem ou define o código dos bancos
        /// </summary>
        public int CodBancos { get; set; }

        /// <summary>
        /// Obtem ou define o cliente
        /// </summary>
        public string Cliente { get; set; }

        /// <summary>
        /// Obtem ou define a data inicial dos boletos
        /// </summary>
        public DateTime? DataInicial { get; set; }

        /// <summary>
        /// Obtem ou define a data final dos boletos
        /// </summary>
        public DateTime? DataFinal { get; set; }

        /// <summary>
        /// Obtem ou define o número do título
        /// </summary>
        public string NumeroTitulo { get; set; }

        /// <summary>
        /// Obtem ou define se a chamada é automática para gerar remessas.
        /// </summary>
        public bool RotinasAutomaticas { get; set; }

        /// <summary>
        /// Obtem ou define o tipo de data a ser filtrada da consulta
        /// </summary>
        public TipoData TipoData { get; set; }

        /// <summary>
        /// Obtem ou define a ordem da consulta
        /// </summary>
        public string Ordem { get; set; }

        /// <summary>
        /// Obtem ou define a direção da ordem
        /// </summary>
        public SortDirection? DirecaoOrdem { get; set; }
    }

    /// <summary>
    /// Classe com os dados dos títulos pesquisados
    /// </summary>
    public class MV_ConsultaTitulos
    {
        /// <summary>
        /// Obtem ou deifne o código do título
        /// </summary>
        public int CodFinanceiroTitulos { get; set; }

        /// <summary>
        /// Obtem ou define o código da empresa
        /// </summary>
        public int CodEmpresas { get; set; }

        /// <summary>
        /// Obtem ou define o código do banco
        /// </summary>
        public int CodBancos { get; set; }

        /// <summary>
        /// Obtem ou define o banco
        /// </summary>
        public string Banco { get; set; }

        /// <summary>
        /// Obtem ou define o código do cliente
        /// </summary>
        public int CodClientes { get; set; }

        /// <summary>
        /// Obtem ou define o número da nota
        /// </summary>
        public string Numero { get; set; }

        /// <summary>
        /// Obtem ou define a sequência da nota
        /// </summary>
        public string NumeroSequencia { get; set; }

        /// <summary>
        /// Obtem ou define o código de barras
        /// </summary>
        public string CodigoBarras { get; set; }

        /// <summary>
        /// Obtem ou define o nome do fornecedor
        /// </summary>
        public string Fornecedor { get; set; }

        /// <summary>
        /// Obtem ou define o valor da nota
        /// </summary>
        public decimal Valor { get; set; }

        /// <summary>
        /// Obtem ou define a data da emissão
        /// </summary>
        public DateTime DataEmissao { get; set; }

        /// <summary>
        /// Obtem ou define a data de vencimento
        /// </summary>
        public DateTime DataVencimento { get; set; }

        /// <summary>
        /// Obtem ou define se foi gerado a remessa
        /// </summary>
        public string RemessaGerada { get; set; }

        /// <summary>
        /// Obtem ou define se foi enviado a remessa pelo banco
        /// </summary>
        public byte EnviadoBanco { get; set; }

        /// <summary>
        /// Obtem ou define a data do pagamento
        /// </summary>
        public DateTime DataPagamento { get; set; }
    }
}
