/*
 * View model for one price-table assignment rule: it carries the rule's code, description and
 * person type, text fields per criterion, and six lists of criterion items (clients, states,
 * fiscal activity, client category, situation and price types).
 * GravarRegrasAtribuicaoTabelasPrecos reads only Cod, TipoPessoa, Descricao and the six lists. The
 * constructor gives every list an empty instance so that writer can read Count on each one without
 * a null check.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra.Entidades
{
    /// <summary>
    /// Regras de Atribuição para Tabelas de Preços
    /// </summary>
    public class MV_RegraAtribuicaoTabelasPrecos
    {

        /// <summary>
        /// Default constructor
        /// </summary>
        public MV_RegraAtribuicaoTabelasPrecos()
        {
            // Each list starts empty rather than null because Gravar reads Count on all six;
            // assigning null through a setter would make that call throw NullReferenceException.
            this.RegrasAtribuicaoTabelasPrecoClientes = new List<MV_RegrasAtribuicaoTabelasPrecoClientes>();
            this.RegrasAtribuicaoTabelasPrecoUF = new List<MV_RegrasAtribuicaoTabelasPrecosUF>();
            this.RegrasAtribuicaoTabelasPrecoAtividadeFiscal = new List<MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal>();
            this.RegrasAtribuicaoTabelasPrecoCategoriaCliente = new List<MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente>();
            this.RegrasAtribuicaoTabelasPrecoSituacao = new List<MV_RegrasAtribuicaoTabelasPrecoSituacao>();
            this.RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos = new List<MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos>();
        }

        /// <summary>
        /// Código
        /// </summary>
        public Int32 Cod { get; set; }

        /// <summary>
        /// Descrição.
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Descrição da Regra.
        /// </summary>
        public string DescricaoRegra { get; set; }

        /// <summary>
        /// Copied as is to the entity. RetornaSqlRegras treats -1 and 2 as matching any customer,
        /// while any other value must equal the customer's own person type.
        /// </summary>
        public int TipoPessoa { get; set; }

        public string TipoPessoaDescricao { get; set; }

        /// <summary>
        /// Gravar does not read these text fields; only the lists below decide which criterion rows
        /// are written.
        /// </summary>
        public string Clientes { get; set; }


        public string Estados { get; set; }

        public string AtividadeFiscal { get; set; }

        public string CategoriaCliente { get; set; }

        public string Situacao { get; set; }

        public string ProdutosPrecosTipos { get; set; }



        /// <summary>
        /// Gravar sets each item's parent rule before handing it to the matching writer, so items
        /// need not carry a rule code of their own.
        /// </summary>
        public List<MV_RegrasAtribuicaoTabelasPrecoClientes> RegrasAtribuicaoTabelasPrecoClientes { get; set; }

        public List<MV_RegrasAtribuicaoTabelasPrecosUF> RegrasAtribuicaoTabelasPrecoUF { get; set; }

        public List<MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal> RegrasAtribuicaoTabelasPrecoAtividadeFiscal { get; set; }

        public List<MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente> RegrasAtribuicaoTabelasPrecoCategoriaCliente { get; set; }

        public List<MV_RegrasAtribuicaoTabelasPrecoSituacao> RegrasAtribuicaoTabelasPrecoSituacao { get; set; }

        public List<MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos> RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos { get; set; }

    }
}
