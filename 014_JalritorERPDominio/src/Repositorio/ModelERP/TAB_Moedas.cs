/*
 * Validates currency records and guards their deletion. Include and update require a description
 * and reject a description already used by another currency. Delete is refused while quotations,
 * crop grain types or grain products still point at this currency. The public Validar must set the
 * type and context before calling the base Validar, because these database checks read _db.
 * Violations are collected in _inconformidades rather than stopping at the first one.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Moedas : EntidadeRN, IEntidade
    {
        public TAB_Moedas()
        {
            // Starts the three navigation collections empty, so a new currency can be read or
            // added to without null checks.
            this.TAB_Cotacoes = new HashSet<TAB_Cotacoes>();
            this.TAB_CulturasTiposGrao = new HashSet<TAB_CulturasTiposGrao>();
            this.TAB_ProdutosGraos = new HashSet<TAB_ProdutosGraos>();
        }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir()
        {
            // Reads the currency code of the first quotation that uses this currency.
            // FirstOrDefault yields null when there is none, and null > 0 is false, so no
            // violation is added. With Cod 5 and a quotation on currency 5, the result is 5 and
            // deletion is refused.
            int? codMoedaNaCotacao = _db
                .TAB_Cotacoes
                .Where(cot => cot.CodMoedas == Cod)
                .Select(cot => cot.CodMoedas)
                .FirstOrDefault();

            if (codMoedaNaCotacao > 0)
                _inconformidades.Add(new RegraInvalida("Existem cotações vinculadas a esta moeda. Não é possível excluir."));

            int? codMoedaNaCulturaTipoGrao = _db
                .TAB_CulturasTiposGrao
                .Where(cult => cult.CodMoedas == Cod)
                .Select(cult => cult.CodMoedas)
                .FirstOrDefault();

            if (codMoedaNaCulturaTipoGrao > 0)
                _inconformidades.Add(new RegraInvalida("Existem cotações vinculadas a esta moeda no cadastro de Culturas Tipos Grãos. Não é possível excluir."));

            // Follows the same pattern as the quotation check. All three queries run, so one
            // delete attempt can collect up to three messages.
            int? codMoedaNaProduto = _db
                .TAB_ProdutosGraos
                .Where(prod => prod.CodMoedas == Cod)
                .Select(prod => prod.CodMoedas)
                .FirstOrDefault();

            if (codMoedaNaProduto > 0)
                _inconformidades.Add(new RegraInvalida("Existem cotações vinculadas a esta moeda no cadastro de Produtos. Não é possível excluir."));
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(this.Descricao)) _inconformidades.Add(new RegraInvalida(string.Format("Descrição não informada."), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_Moedas>(x => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excludes the record's own Cod, so updating a currency without changing its
            // description does not match itself.
            IQueryable<TAB_Moedas> moeda = _db.TAB_Moedas.Where(mo => mo.Cod != Cod && mo.Descricao.Equals(Descricao));

            if (moeda.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Moeda {0} já cadastrada.", Descricao), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_Moedas>(x => x.Descricao)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public decimal? BonificacaoMaxima { get; set; }

        public virtual ICollection<TAB_Cotacoes> TAB_Cotacoes { get; set; }
        public virtual ICollection<TAB_CulturasTiposGrao> TAB_CulturasTiposGrao { get; set; }
        public virtual ICollection<TAB_ProdutosGraos> TAB_ProdutosGraos { get; set; }
    }
}
