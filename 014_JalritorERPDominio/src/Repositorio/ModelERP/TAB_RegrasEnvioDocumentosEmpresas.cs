/*
 * Validates the link between a company and a document sending rule and writes an audit entry for
 * it. Validar stores the mode and the database context, runs the base validation, and then records
 * the audit. Insert requires both the rule and the company and refuses a repeated pair. Update
 * checks presence only. Delete is the one hook here that queries on removal: it refuses to remove
 * a link when it is the only company row left for its rule, so every rule keeps at least one
 * company.
 */
using System;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasEnvioDocumentosEmpresas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            // The company key, not its name, goes into the text, e.g. "Excluiu a Empresa [7]" when
            // auditoriaAcao is Excluiu. The audit record is keyed by the rule code.
            new Auditoria(_db).Gravar(auditoriaAcao
                                                        , String.Format("{0} a Empresa [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), this.CodEmpresas)
                                                        , "Regras Envio Documentos"
                                                        , this.CodRegrasEnvioDocumentos.ToString()
                                                        , "");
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
        {
            
        }
        
        protected override void ValidarAoExcluir()
        {
            // Counts the company links of this rule, joined to the rule table so that only links
            // whose rule exists are counted. With companies 3 and 7 on the rule, the count is 2
            // and deleting 7 is allowed. Then only 3 is left, the count is 1, and deleting it is
            // refused. A count of 0 adds nothing. The check looks only at the count, not at
            // whether the remaining row is this one.
            if ((from rempAux in _db.TAB_RegrasEnvioDocumentosEmpresas
                 join regras in _db.TAB_RegrasEnvioDocumentos
                           on rempAux.CodRegrasEnvioDocumentos equals regras.Cod
                 where rempAux.CodRegrasEnvioDocumentos == this.CodRegrasEnvioDocumentos
                 select new
                 {
                     regras,

                     rempAux
                 }).Where(x => x.regras.Cod == this.CodRegrasEnvioDocumentos).Select(x => x.rempAux.Cod).Count() == 1)
                _inconformidades.Add(new RegraInvalida("A exclusão não pode ser realizada, pois é necessário manter ao menos uma empresa informada na regra.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosEmpresas>(x => x.CodRegrasEnvioDocumentos)));
        }

        private void AjustarCampos()
        {
            
        }

        private void ValidarCampos()
        {
            // A nonzero key or an attached navigation object satisfies each requirement.
            if (this.CodRegrasEnvioDocumentos.Int() == 0 && this.TAB_RegrasEnvioDocumentos == null)
                _inconformidades.Add(new RegraInvalida("Regras de Envio de Documentos não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosEmpresas>(x => x.CodRegrasEnvioDocumentos)));

            if (this.CodEmpresas.Int() == 0 && this.TAB_Empresas == null)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosEmpresas>(x => x.CodEmpresas)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Any other row with the same rule and company pair is a duplicate. This runs only on
            // insert.
            var listaDuplicidade = _db.TAB_RegrasEnvioDocumentosEmpresas.Where(remp => remp.Cod != this.Cod &&
                                                                                                                                        remp.CodRegrasEnvioDocumentos == this.CodRegrasEnvioDocumentos &&
                                                                                                                                        remp.CodEmpresas ==this.CodEmpresas);

            if (listaDuplicidade.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Empresa já foi vinculada com esta regra de envio de documentos.",
                                                                         ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosEmpresas>(x => x.CodEmpresas)));
            }
        }

        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodRegrasEnvioDocumentos { get; set; }

        public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
