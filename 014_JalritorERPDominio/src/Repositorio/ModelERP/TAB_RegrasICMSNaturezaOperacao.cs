/*
 * Validates the link between an ICMS rule and a nature of operation and records it in the audit
 * trail. Validar runs the base validation with the given kind and context. Insert checks the
 * required keys and duplicate links, while update checks only the keys.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.Linq;

    public class TAB_RegrasICMSNaturezaOperacao : EntidadeRN, IEntidade
    {
        public TAB_RegrasICMSNaturezaOperacao()
        { }

        public int Cod { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public int CodRegrasICMS { get; set; }

        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }

        public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            
            Validar();
            
            // Uses the same Regras ICMS entity name and rule-code key as the company links, so
            // both kinds of link appear together under one rule.
            new Auditoria(_db).Gravar(auditoriaAcao, String.Format("{0} a Natureza de operação [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), CodNaturezaOperacao), "Regras ICMS", this.CodRegrasICMS.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        { }

        protected override void ValidarAoExcluir()
        { }

        private void ValidarCampos()
        {
            // Either a non-zero rule key or an attached TAB_RegrasICMS satisfies the rule check.
            // The nature of operation has no such alternative and must have a non-zero key.
            if (ConversorHelper.Int(CodRegrasICMS) == 0 && this.TAB_RegrasICMS == null)
                _inconformidades.Add(new RegraInvalida("Regras ICMS não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNaturezaOperacao>(x => x.CodRegrasICMS)));

            if (ConversorHelper.Int(CodNaturezaOperacao) == 0)
                _inconformidades.Add(new RegraInvalida("Natureza de Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNaturezaOperacao>(x => x.CodNaturezaOperacao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excludes this row by Cod, then looks for the same rule and nature pair. If rule 4
            // and nature 7 are already linked, a second 4/7 row is refused.
            var existeRegistro = _db.TAB_RegrasICMSNaturezaOperacao.Where(renat => renat.Cod != this.Cod && renat.CodRegrasICMS == this.CodRegrasICMS && renat.CodNaturezaOperacao == this.CodNaturezaOperacao);
            if (existeRegistro.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Natureza de Operação já foi vinculada com esta regra de ICMS.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSNaturezaOperacao>(x => x.CodNaturezaOperacao)));
            }
        }
    }
}
