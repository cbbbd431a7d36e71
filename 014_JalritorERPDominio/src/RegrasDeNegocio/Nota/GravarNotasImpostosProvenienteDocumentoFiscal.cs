/*
 * Creates or updates a tax record tied to a note and product by copying the input's fields onto a
 * tracked entity, validating it and registering it with the context. The caller chooses whether to
 * save at once; otherwise a later SaveChanges on the same context commits it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    public class GravarNotasImpostosProvenienteDocumentoFiscal
    {
        private DataBaseEntities db;
        /// <summary>
        /// A caller-supplied context lets several writes share one save; with null, the class
        /// creates its own context.
        /// </summary>
        public GravarNotasImpostosProvenienteDocumentoFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public TAB_NotasImpostosProvenienteDocumentoFiscal Gravar(NotasImpostosProvenienteDocumentoFiscal imposto, bool PersisteEntidade)
        {
            try
            {
                var impostoTab = new TAB_NotasImpostosProvenienteDocumentoFiscal();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Save;

                if (imposto.Edit)
                {
                    // In edit mode the existing row is loaded by Cod, so a missing row stops the
                    // operation before any field is copied.
                    impostoTab = db.TAB_NotasImpostosProvenienteDocumentoFiscal.Find(imposto.Cod);

                    if (impostoTab == null)
                        throw new RegraDeNegocioException("Imposto do produto proveniente de documento fiscal não encontrado.");

                    tipoValidacao = TipoDeValidacao.Edit;
                }

                impostoTab.CodNotas = imposto.CodNotas;
                impostoTab.CodUsuarios = imposto.CodUsuarios;
                impostoTab.CodProdutos = imposto.CodProdutos;
                impostoTab.CodigoAjuste = imposto.CodigoAjuste;
                impostoTab.Aliquota = imposto.Aliquota;
                impostoTab.ValorBase = imposto.ValorBase;
                impostoTab.Valor = imposto.Valor;
                // Validation gets the Save or Edit mode and the context, and runs before the
                // entity is added or marked modified.
                impostoTab.Validar(tipoValidacao, db);

                if (imposto.Edit)
                    db.Entry(impostoTab).State = System.Data.Entity.EntityState.Modified;
                else
                    db.TAB_NotasImpostosProvenienteDocumentoFiscal.Add(impostoTab);

                if (PersisteEntidade)
                    db.SaveChanges();

                return impostoTab;
            }
            catch (RegraDeNegocioException Ex)
            {
                // Only business-rule exceptions are rewrapped, keeping the original as inner
                // exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(Ex.Message, Ex);
            }
        }
    }
}
