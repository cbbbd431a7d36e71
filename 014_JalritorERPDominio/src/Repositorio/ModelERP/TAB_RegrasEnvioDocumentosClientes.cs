/*
 * Validates the link between a client and a document sending rule and writes an audit entry for
 * it. Validar stores the mode and the database context, then runs the base validation, which
 * reaches the hooks below. Insert requires both the rule and the client and refuses a second link
 * of the same client to the same rule. Update checks only that both are present, and cancel and
 * delete add no checks. Every problem goes into _inconformidades with the name of the property it
 * concerns.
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
    public class TAB_RegrasEnvioDocumentosClientes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            // The audit text logs the client key, not its name, e.g. "Gravou o Cliente [42]". A
            // null CodClientes leaves the brackets empty. The entry is keyed by the rule code and
            // written whether or not validation found problems.
            new Auditoria(_db).Gravar(auditoriaAcao
                                                        , String.Format("{0} o Cliente [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), this.CodClientes)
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
            // Either a nonzero key or an attached navigation object satisfies each requirement, so
            // a rule or client set only as an object still passes.
            if (this.CodRegrasEnvioDocumentos.Int() == 0 && this.TAB_RegrasEnvioDocumentos == null)
                _inconformidades.Add(new RegraInvalida("Regras de Envio de Documentos não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosClientes>(x => x.CodRegrasEnvioDocumentos)));

            if (this.CodClientes.Int() == 0 && this.TAB_Clientes == null)
                _inconformidades.Add(new RegraInvalida("Cliente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosClientes>(x => x.CodClientes)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The same pair of rule and client on any other Cod counts as a duplicate. Count() > 0
            // runs as a single count query on the database.
            var listaDuplicidade = _db.TAB_RegrasEnvioDocumentosClientes.Where(rcli => rcli.Cod != this.Cod &&
                                                                                                                                    rcli.CodRegrasEnvioDocumentos == this.CodRegrasEnvioDocumentos &&
                                                                                                                                    rcli.CodClientes ==this.CodClientes);

            if (listaDuplicidade.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Cliente já foi vinculado com esta regra de envio de documentos.",
                                                                         ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosClientes>(x => x.CodClientes)));
            }
        }

        public int Cod { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public Nullable<int> CodRegrasEnvioDocumentos { get; set; }

        public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
    }
}
