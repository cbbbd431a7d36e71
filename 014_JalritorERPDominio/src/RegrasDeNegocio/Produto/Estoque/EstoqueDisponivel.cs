/*
 * Builds a stock availability calculation that callers configure by chaining the "as..." methods
 * on one instance before calling Query. Those methods set flags and lists of codes to leave out,
 * and each returns the same instance. The formula string is cached in _formula. It is read from
 * the general configuration on first use, falls back to a built-in default, or is replaced through
 * asFormula. Call order matters: asMobile edits whatever formula is current, so a later asFormula
 * call discards that edit.
 */
using Evvavex.RegrasPromocoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using LinqKit;
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.Objects;
using System.Data.Entity.SqlServer;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        private DataBaseEntities db;
        private string _formula;
        private Boolean Mobile = false;
        private Boolean ConsultaPorLoteGrade = false;
        private Boolean _desconsiderarEmpresasConfiguradorGeral = false;
        private Boolean _naoConsiderarPedidosComprasNoDisponivel = false;
        private Boolean _naoConsiderarPedidosVendasNoDisponivel = false;
        private Boolean _naoConsiderarPrevendasNoDisponivel = false;
        private Boolean _considerarEmpresasUsuario     = false;
        private Boolean _forcarIncluirPrevendasPedidos = false;
        private List<int> _tipoEstoque = new List<int>();
        private List<int> CodOrdensServicosNewDesconsiderar = null;
        private List<int> CodPreVendasDesconsiderar = null;
        private List<int> CodPedidosItensVendaDesconsiderar = null;
        private List<int> CodPedidosItensCompraDesconsiderar = null;
        private MV_FormulaEstoqueDisponivel _mvFormulaEstoqueDisponivel = new MV_FormulaEstoqueDisponivel();
        private Dictionary<int, String> _operadoresTipoEstoque = new Dictionary<int, string>();

        /// <summary>
        /// Without a context argument the instance creates its own; passing one lets the caller
        /// share an existing context.
        /// </summary>
        public EstoqueDisponivel(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        private string Formula {
            get {
                // A null or empty cache triggers a load, so setting the formula to an empty string
                // through asFormula makes the next read reload it from the configuration.
                if (String.IsNullOrEmpty(_formula))
                {
                    // An empty configured formula counts as unset and uses the default, whose
                    // terms are separated by "|".
                    if (!String.IsNullOrEmpty(db.ConfGeral.FormulaEstoqueDisponivel))
                        _formula = db.ConfGeral.FormulaEstoqueDisponivel;
                    else
                        _formula = "+L1|-OS|-PRV|-PV|+PC|-VF|+CF|+PRD|+PRDS|+PRDSET";
                }
                return _formula;
            }
            set
            {
                _formula = value;
            }
        }

        public EstoqueDisponivel asConsultaPorLoteGrade()
        {
            this.ConsultaPorLoteGrade = true;
            return this;
        }

        public EstoqueDisponivel asForcarIncluirPrevendasPedidos()
        {
            this._forcarIncluirPrevendasPedidos = true;
            return this;
        }

        public EstoqueDisponivel asDesconsiderarEmpresasConfiguradorGeral()
        {
            this._desconsiderarEmpresasConfiguradorGeral = true;
            return this;
        }

        /// <summary>
        /// Sets the formula directly, so a later read does not consult the configuration unless the
        /// value given is null or empty.
        /// </summary>
        public EstoqueDisponivel asFormula(string formula)
        {
            this.Formula = formula;
            return this;
        }

        /// <summary>
        /// The list is stored as given and not copied; null means no codes are set.
        /// </summary>
        public EstoqueDisponivel asCodOrdensServicosNewDesconsiderar(List<Int32> Cods)
        {
            this.CodOrdensServicosNewDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPreVendasDesconsiderar(List<Int32> Cods)
        {
            this.CodPreVendasDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPedidosItensVendaDesconsiderar(List<Int32> Cods)
        {
            this.CodPedidosItensVendaDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asCodPedidosItensCompraDesconsiderar(List<Int32> Cods)
        {
            this.CodPedidosItensCompraDesconsiderar = Cods;
            return this;
        }

        public EstoqueDisponivel asMobile(Boolean mobile)
        {
            // Removes the two terms by plain text replacement and leaves the separators behind.
            // The default formula ends up as "+L1|-OS|-PRV|-PV|+PC|||+PRD|+PRDS|+PRDSET". Passing
            // false leaves the formula unchanged.
            if (mobile)
                this.Formula = this.Formula.Replace("-VF", "").Replace("+CF", "");

            return this;
        }

        public EstoqueDisponivel asConsiderarEmpresasUsuario(Boolean considerarEmpresasUsuario)
        {
            _considerarEmpresasUsuario = considerarEmpresasUsuario;
            return this;
        }

        public List<Int32> RetornaTiposEstoques(string formulaEstoqueDisponivel = "")
        {
            // Passes the argument to FormulaQuery and then returns the _tipoEstoque list held by
            // this instance.
            FormulaQuery(formulaEstoqueDisponivel);

            return _tipoEstoque;
        }

        public MV_FormulaEstoqueDisponivel RetornaFormulaEstoqueDisponivel(String formulaEstoqueDisponivel = "")
        {
            // Returns the shared _mvFormulaEstoqueDisponivel instance after FormulaQuery runs with
            // the given formula.
            FormulaQuery(formulaEstoqueDisponivel);
              
            return _mvFormulaEstoqueDisponivel;
        }

        public IQueryable<Entidades.EstoqueDisponivel> Query(int codEmpresas)
        {
            // Wraps the single company code in a list and delegates to the list overload.
            return this.Query(new List<int>() { codEmpresas });
        }
    }
}
