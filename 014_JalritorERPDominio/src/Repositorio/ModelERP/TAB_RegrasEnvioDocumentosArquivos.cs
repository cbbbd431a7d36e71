/*
 * Validates a file attached to a document sending rule and writes an audit entry for it. The
 * caller passes the validation mode and the database context to Validar. Validar stores both
 * before running the base validation, so the insert hook below can query that same context. Insert
 * checks the required fields and then looks for another file with the same description under the
 * same rule. Update checks fields only, and cancel and delete add no checks. Problems are
 * collected in _inconformidades as RegraInvalida entries tied to a property name, not thrown.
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
    public class TAB_RegrasEnvioDocumentosArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            // _db must be set before Validar() runs, because ValidarRegistroDuplicado queries it.
            _db = db;

            Validar();
            // The audit entry is written right after validation, with no check of _inconformidades
            // in between. The verb is "Excluiu" only when auditoriaAcao is Excluiu and "Gravou"
            // otherwise, e.g. "Gravou Arquivo [Contrato]". The rule code is the audit key, and a
            // null CodRegrasEnvioDocumentos gives an empty string.
            new Auditoria(_db).Gravar(auditoriaAcao
                                                        , String.Format("{0} Arquivo [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), this.DescricaoArquivo)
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

        }

        private void AjustarCampos()
        {
            
        }

        private void ValidarCampos()
        {
            // The rule counts as given when either the key is nonzero or the navigation object is
            // set, so a row whose rule is attached only as an object still passes.
            if (this.CodRegrasEnvioDocumentos.Int() == 0 && this.TAB_RegrasEnvioDocumentos == null)
                _inconformidades.Add(new RegraInvalida("Regras de Envio de Documentos não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosArquivos>(x => x.CodRegrasEnvioDocumentos)));

            // Only null is refused, so a zero-length array passes this check.
            if ((this.ArquivoBytes == null))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosArquivos>(x => x.Cod)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Skipping this.Cod keeps the row from matching itself. This runs only on insert, so
            // an update that changes DescricaoArquivo to one already used under the rule is not
            // caught here.
            var listaDuplicidade = _db.TAB_RegrasEnvioDocumentosArquivos.Where(rarq => rarq.Cod != this.Cod &&
                                                                                                                                    rarq.CodRegrasEnvioDocumentos == this.CodRegrasEnvioDocumentos &&
                                                                                                                                    rarq.DescricaoArquivo == this.DescricaoArquivo);

            if (listaDuplicidade.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(String.Format("Arquivo com a descrição {0} já foi vinculado com esta regra de envio de documentos.", this.DescricaoArquivo),
                                                                         ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosArquivos>(x => x.DescricaoArquivo)));
            }
        }

        public int Cod { get; set; }
        public Nullable<int> CodRegrasEnvioDocumentos { get; set; }
        public string DescricaoArquivo { get; set; }
        public byte[] ArquivoBytes { get; set; }

        public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
