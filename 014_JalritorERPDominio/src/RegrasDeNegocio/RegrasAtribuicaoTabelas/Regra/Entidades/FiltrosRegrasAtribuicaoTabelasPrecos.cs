using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra.Entidades
{
    /// <summary>
    /// Filtros de consulta para as Regras de Atribuição de Tabelas de Preços
    /// </summary>
    public class FiltrosRegrasAtribuicaoTabelasPrecos
    {

        /// <summary>
        /// Default constructor
        /// </summary>
        public FiltrosRegrasAtribuicaoTabelasPrecos()
        {
            // The lists start empty rather than null, so callers can add values directly and
            // readers can iterate without a null check.
            this.CodClientes = new List<int>();
            this.Estados = new List<string>();
            this.AtividadeFiscal = new List<int>();
            this.CategoriaCliente = new List<int>();
            this.Situacao = new List<int>();
            this.CodProdutosPrecosTipos = new List<int>();
        }

        /// <summary>
        /// Filtro de descrição da regra, ou pelo tipo da tabela de preços vinculados a ela
        /// </summary>
        public string Pesquisar { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para Tipo de Pessoa
        /// </summary>
        public int TipoPessoa { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para determinados clientes
        /// </summary>
        public List<int> CodClientes { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para determinados Estados (independentemente da cidade)
        /// </summary>
        public List<string> Estados { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para determinados tipos de Atividade Fiscal
        /// </summary>
        public List<int> AtividadeFiscal { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para determinados tipos de Categorias de Cliente
        /// </summary>
        public List<int> CategoriaCliente { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para tipos de Situações
        /// </summary>
        public List<int> Situacao { get; set; }
        /// <summary>
        /// Filtro da Rgera de Atribuição de Tabelas de Preços para determinados tipos de CodProdutosPrecosTipos
        /// </summary>
        public List<int> CodProdutosPrecosTipos { get; set; }


    }
}
