/*
 * Entity linking a document-sending rule to an operation nature, with its own validation and
 * auditing. Validar stores the validation type and database context in shared base fields, runs
 * the inherited validation, then writes an audit entry. The include, update and delete checks read
 * those fields and add any failures to _inconformidades.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasEnvioDocumentosNaturezas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // These must be set before Validar() runs, because the duplicate and deletion checks
            // query through _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The audit text says "Excluiu" only for a delete action, otherwise "Gravou", and the
            // entry is keyed by the parent rule code rather than by this row's Cod.
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} a Natureza [{1}]", ((auditoriaAcao == Auditoria.Acao.Excluiu) ? "Excluiu" : "Gravou"), CodNaturezaOperacao), "Regras Envio Documentos", CodRegrasEnvioDocumentos.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            // Duplicates are checked only on insert; an update that changes the nature is not
            // re-checked here.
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
            // For the parent rule, this counts linked natures, products and product groups,
            // counting only links whose target row exists through the joins.
            var lst = from r in _db.TAB_RegrasEnvioDocumentos
                      where r.Cod == CodRegrasEnvioDocumentos
                      select new
                      {
                          NaturezasRegrasEnvioDocumentos = (from rnat in _db.TAB_RegrasEnvioDocumentosNaturezas join nat in _db.TAB_NaturezaOperacao on rnat.CodNaturezaOperacao equals nat.Cod where rnat.CodRegrasEnvioDocumentos == r.Cod select rnat.Cod).Count(),
                          ProdutosRegrasEnvioDocumentos = (from rprod in _db.TAB_RegrasEnvioDocumentosProdutos join prod in _db.TAB_Produtos on rprod.CodProdutos equals prod.Cod where rprod.CodRegrasEnvioDocumentos == r.Cod select rprod.Cod).Count(),
                          ProdutosGruposRegrasEnvioDocumentos = (from rgrup in _db.TAB_RegrasEnvioDocumentosProdutosGrupos join grup in _db.TAB_ProdutosGrupos on rgrup.CodProdutosGrupos equals grup.Cod where rgrup.CodRegrasEnvioDocumentos == r.Cod select rgrup.Cod).Count()
                      };

            foreach (var item in lst.ToList())
            {
                // Example: a rule with 1 nature, 0 products and 0 groups would be left empty by
                // this delete, so it is refused; with 2 natures, or 1 nature plus any product, the
                // delete passes.
                if (item.NaturezasRegrasEnvioDocumentos == 1 && item.ProdutosRegrasEnvioDocumentos == 0 && item.ProdutosGruposRegrasEnvioDocumentos == 0)
                    _inconformidades.Add(new RegraInvalida("A exclusão não pode ser realizada, pois é necessário manter ao menos um produto, um grupo de produto ou uma natureza de operação informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosNaturezas>(x => x.CodRegrasEnvioDocumentos)));
            }
        }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            // Either the key or the navigation object is enough, so a parent that is attached but
            // not yet saved, with code 0, still passes.
            if (Evvavex.Util.ConversorHelper.Int(CodRegrasEnvioDocumentos) == 0 && TAB_RegrasEnvioDocumentos == null)
                _inconformidades.Add(new RegraInvalida("Regras de Envio de Documentos não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosNaturezas>(x => x.CodRegrasEnvioDocumentos)));

            if (Evvavex.Util.ConversorHelper.Int(CodNaturezaOperacao) == 0 && TAB_NaturezaOperacao == null)
                _inconformidades.Add(new RegraInvalida("Natureza de Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosNaturezas>(x => x.CodNaturezaOperacao)));
        }

        private void ValidarRegistroDuplicado()
        {
            //Validar para que não seja adicionado o mesmo cod natureza de operação na mesma regra de envio de documentos
            var lst = _db.TAB_RegrasEnvioDocumentosNaturezas.Where(rnat => rnat.Cod != Cod && rnat.CodRegrasEnvioDocumentos == CodRegrasEnvioDocumentos && rnat.CodNaturezaOperacao == CodNaturezaOperacao);
            if (lst.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Natureza de Operação já foi vinculada com esta regra de envio de documentos.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosNaturezas>(x => x.CodNaturezaOperacao)));
            }
        }

        public int Cod { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public Nullable<int> CodRegrasEnvioDocumentos { get; set; }

        /// <summary>
        /// Navigation properties for the parent rule and the operation nature, used by
        /// ValidarCampos as alternatives to the foreign keys.
        /// </summary>
        public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
    }
}
