/*
 * Validates an agrochemical application type when it is included or updated, then records an audit
 * entry. Validar(tipo, db) stores the validation kind and the context, runs the inherited
 * Validar(), and writes to Auditoria with the action held in auditoriaAcao. Include and update
 * both check that Descricao is present, is at most 50 characters long and is not used by another
 * record. Each problem is added to _inconformidades.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.EFDReinf.Entidade;
using Util = Jalritor.Util;
using linq = System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_TiposAplicacaoAgrotoxicos : EntidadeRN, Util.UI.IEntidade
    {
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The audit text says Excluiu when auditoriaAcao is Excluiu and Gravou for any other
            // action, followed by Cod and Descricao.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Tipos de Aplicação Agrotóxicos. [{Cod.ToString()}, {Descricao}]", "TiposAplicacoesAgrotoxico", Cod.ToString(), string.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            
        }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            // The two checks exclude each other: a missing description yields one message, and the
            // length is checked only when a description is present.
            if (string.IsNullOrEmpty(Descricao))
            {
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TiposAplicacaoAgrotoxicos>(x => x.Descricao)));
            }
            else if (Descricao.Length > 50)
            {
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 50 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TiposAplicacaoAgrotoxicos>(x => x.Descricao)));
            }
        }

        private void ValidarRegistroDuplicado()
        {
            // The record's own Cod is excluded, so updating it with an unchanged description is
            // not flagged as a duplicate.
            var tiposAplicacaoAgrotoxico = _db.TAB_TiposAplicacaoAgrotoxicos.Where(c => c.Descricao.Equals(Descricao) && c.Cod != Cod);

            if (tiposAplicacaoAgrotoxico.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Já existe um tipo de aplicação agrotóxicos com essa descrição."), Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TiposAplicacaoAgrotoxicos>(x => x.Descricao)));
            }
        }

        public TAB_TiposAplicacaoAgrotoxicos()
        {
            this.TAB_ProdutosDosagens = new HashSet<TAB_ProdutosDosagens>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }

        public virtual ICollection<TAB_ProdutosDosagens> TAB_ProdutosDosagens { get; set; }
    }
}
