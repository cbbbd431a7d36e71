/*
 * Holds the settings for an available-stock query over the DataBaseEntities context: a formula
 * string, boolean switches, lists of codes to leave out, and a set of operator strings. Callers
 * build one instance, chain the fluent "as..." methods, each of which changes a field and returns
 * the same instance, and then call Query. Nothing here runs a query; the single-company Query
 * overload only wraps its code in a list and forwards it to the list-taking overload.
 */
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Services;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Estoque;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.SqlClient;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Utilidades;
using Jalritor.Util.UI.Helpers;
using EntityFramework.Functions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Context used for all reads, including the fallback formula from ConfGeral; it is either
        /// the caller's context or one created by the constructor.
        /// </summary>
        Repositorio.DataBaseEntities db;

        /// <summary>
        /// Backing value for Formula; null or empty means not set yet.
        /// </summary>
        private string _formula;

        /// <summary>
        /// All switches start false and can only be turned on through the fluent methods; none can
        /// be switched back off.
        /// </summary>
        private bool Mobile = false;
        private bool ConsultaPorLoteGrade = false;
        private bool DesconsiderarEmpresasConfiguradorGeral = false;
        private bool NaoConsiderarPedidosComprasDisponivel = false;

        /// <summary>
        /// Null until a caller supplies a list; the fluent setters store the caller's list
        /// reference, so later changes the caller makes to that list are seen here.
        /// </summary>
        private List<int> CodOrdensServicosNewDesconsiderar = null;
        private List<int> CodPreVendasDesconsiderar = null;
        private List<int> CodPedidosItensVendaDesconsiderar = null;
        private List<int> CodPedidosItensCompraDesconsiderar = null;

        /// <summary>
        /// Operator fields all start as empty strings.
        /// </summary>
        private string OperadorTipoEstoque1 = string.Empty;
        private string OperadorTipoEstoque2 = string.Empty;
        private string OperadorTipoEstoque3 = string.Empty;
        private string OperadorTipoEstoque4 = string.Empty;
        private string OperadorTipoEstoque5 = string.Empty;
        private string OperadorTipoEstoque6 = string.Empty;
        private string OperadorTipoEstoque7 = string.Empty;
        private string OperadorTipoEstoque8 = string.Empty;
        private string OperadorTipoEstoque9 = string.Empty;
        private string OperadorTipoEstoque10 = string.Empty;
        private string OperadorTipoEstoque11 = string.Empty;
        private string OperadorTipoEstoque12 = string.Empty;
        private string OperadorTipoEstoque13 = string.Empty;
        private string OperadorTipoEstoque14 = string.Empty;
        private string OperadorTipoEstoque15 = string.Empty;
        private string OperadorOrdensServicos = string.Empty;
        private string OperadorPreVenda = string.Empty;
        private string OperadorPedidosVenda = string.Empty;
        private string OperadorPedidosCompra = string.Empty;
        private string OperadorVendaEntregaFutura = string.Empty;
        private string OperadorCompraEntregaFutura = string.Empty;
        private string OperadorProducao = string.Empty;
        private string OperadorProducoes = string.Empty;
        private string OperadorProducoesComponentes = string.Empty;
        private string OperadorProducoesSementesEtapas = string.Empty;

 

        /// <summary>
        /// Passing an existing context lets this query share it; with null, a new DataBaseEntities
        /// is created.
        /// </summary>
        public EstoqueDisponivel(Repositorio.DataBaseEntities db = null)
        {
            if (db == null) this.db = new DataBaseEntities();
            else this.db = db;
        }

        private string Formula
        {
            get
            {
                // Checked on every read, so an empty value set through asFormula counts as unset.
                // For example, asFormula("") makes the next read fall back to ConfGeral.
                if (string.IsNullOrEmpty(_formula))
                {
                    // A non-empty configured formula wins; otherwise a built-in pipe-separated
                    // list of signed tokens is used.
                    if (!string.IsNullOrEmpty(db.ConfGeral.FormulaEstoqueDisponivel)) _formula = db.ConfGeral.FormulaEstoqueDisponivel;
                    else _formula = "+L1|-OS|-PRV|-PV|+PC|-VF|+CF|+PRD|+PRDS|+PRDSET";
                }
                return _formula;
            }
            set
            {
                _formula = value;
            }
        }

        public EstoqueDisponivel asMobile()
        {
            this.Mobile = true;
            return this;
        }

        public EstoqueDisponivel asConsultaPorLoteGrade()
        {
            this.ConsultaPorLoteGrade = true;
            return this;
        }

        public EstoqueDisponivel asDesconsiderarEmpresasConfiguradorGeral()
        {
            this.DesconsiderarEmpresasConfiguradorGeral = true;
            return this;
        }

        /// <summary>
        /// Passing null or an empty string does not disable the formula, because the Formula getter
        /// then falls back to the configured or built-in value.
        /// </summary>
        public EstoqueDisponivel asFormula(string formula)
        {
            this.Formula = formula;
            return this;
        }

        public EstoqueDisponivel asCodOrdensServicosNewDesconsiderar(List<int> Cods)
        {
            this.CodOrdensServicosNewDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPreVendasDesconsiderar(List<int> Cods)
        {
            this.CodPreVendasDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPedidosItensVendaDesconsiderar(List<int> Cods)
        {
            this.CodPedidosItensVendaDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPedidosItensCompraDesconsiderar(List<int> Cods)
        {
            this.CodPedidosItensCompraDesconsiderar = Cods;
            return this;
        }

        /// <summary>
        /// Convenience overload for a single company.
        /// </summary>
        public IQueryable<Entidades.EstoqueDisponivel> Query(int codEmpresas)
        {
            return Query(new List<int>() { codEmpresas });
        }
    }
}
