/*
 * Inserts or updates one integration of a diagnostic. A positive Cod means update of a row that
 * must exist; otherwise a new entity is created. The parent is linked either by object reference
 * or by foreign key, fields are copied and validated, and the entity is marked modified or added.
 * It is saved now only when PersisteEntidade is true, which lets GravarDiagnosticos batch children
 * with a new parent.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class GravarDiagnosticosIntegracoes
    {
        private DataBaseEntities _db;

        public GravarDiagnosticosIntegracoes(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public agrotoxico_TAB_DiagnosticosIntegracoes Gravar(DiagnosticosIntegracoes diagnosticoIntegracoes, bool PersisteEntidade)
        {
            try
            {
                var tipoVal = TipoDeValidacao.Incluir;
                agrotoxico_TAB_DiagnosticosIntegracoes entityToBeGraved = new agrotoxico_TAB_DiagnosticosIntegracoes();

                // Cod 0 or negative means insert; a positive Cod that isn't found throws.
                if (diagnosticoIntegracoes.Cod > 0)
                {
                    entityToBeGraved = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Find(diagnosticoIntegracoes.Cod);

                    if (entityToBeGraved == null)
                        throw new RegraDeNegocioException("Cadastro da Integração não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoVal = TipoDeValidacao.Atualizar;
                }

                // A parent object, set by GravarDiagnosticos for a not-yet-saved diagnostic, takes
                // priority; otherwise the plain CodDiagnosticos key is used.
                if (diagnosticoIntegracoes.agrotoxico_TAB_Diagnosticos != null)
                    entityToBeGraved.agrotoxico_TAB_Diagnosticos = diagnosticoIntegracoes.agrotoxico_TAB_Diagnosticos;
                else
                    entityToBeGraved.CodDiagnosticos = diagnosticoIntegracoes.CodDiagnosticos;

                entityToBeGraved.TipoIntegracao = diagnosticoIntegracoes.TipoIntegracao;
                entityToBeGraved.CodigoIntegracao = diagnosticoIntegracoes.CodigoIntegracao;
                // Descricao is copied as given, null included; ConsultarDiagnosticosIntegracoes
                // falls back to the code when reading.
                entityToBeGraved.Descricao = diagnosticoIntegracoes.Descricao;

                // Validation runs before the entity is added, so a rejected new integration is
                // never tracked.
                entityToBeGraved.Validar(tipoVal, _db);

                if (tipoVal == TipoDeValidacao.Atualizar)
                    _db.Entry(entityToBeGraved).State = EntityState.Modified;
                else
                    _db.agrotoxico_TAB_DiagnosticosIntegracoes.Add(entityToBeGraved);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return entityToBeGraved;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule exceptions are rethrown with the same message and the original as
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
