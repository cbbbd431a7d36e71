/*
 * Validates the link between an ICMS rule and a company and records it in the audit trail. Validar
 * runs the base validation with the given kind and context. Insert checks the required keys and
 * duplicate links, while update checks only the keys.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.Linq;

    public class TAB_RegrasICMSEmpresas : EntidadeRN, IEntidade
    {
        public TAB_RegrasICMSEmpresas()
        { }

        public int Cod { get; set; }

        public int? CodEmpresas { get; set; }

        public int? CodRegrasICMS { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }

        public virtual TAB_RegrasICMS TAB_RegrasICMS { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            
            Validar();
            
            // The audit entry is filed under the entity name Regras ICMS with the rule code as
            // key, so it appears in the rule's history rather than under the link's own Cod.
            new Auditoria(_db).Gravar(auditoriaAcao, String.Format("{0} a Empresa [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), CodEmpresas), "Regras ICMS", this.CodRegrasICMS.ToString(), "", false);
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
            // A rule counts as given when either the key is non-zero or the navigation object is
            // set. This lets a link be validated together with a rule that has no key yet.
            if (ConversorHelper.Int((object)CodRegrasICMS) == 0 && this.TAB_RegrasICMS == null)
                _inconformidades.Add(new RegraInvalida("Regras ICMS não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSEmpresas>(x => x.CodRegrasICMS)));

            if (ConversorHelper.Int((object)CodEmpresas) == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSEmpresas>(x => x.CodEmpresas)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A duplicate is another row with the same rule and company pair, and the error is
            // tied to CodEmpresas.
            var existeRegistro = _db.TAB_RegrasICMSEmpresas.Where(remp => remp.Cod != this.Cod && remp.CodRegrasICMS == this.CodRegrasICMS && remp.CodEmpresas == this.CodEmpresas);
            if (existeRegistro.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Empresa já foi vinculada com esta regra de ICMS.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasICMSEmpresas>(x => x.CodEmpresas)));
            }
        }
    }
}
