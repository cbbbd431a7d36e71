/*
 * Inserts or updates a diagnostic from its data carrier. A positive Cod means updating an existing
 * row, which must exist; otherwise a new entity is created. Descricao and NomeComum are copied,
 * the entity is validated for the chosen mode, then marked modified or added. Only on insert, each
 * integration in the carrier is linked to the new entity and saved through
 * GravarDiagnosticosIntegracoes on the same context, so one SaveChanges writes parent and
 * children. The tracked entity is returned; with PersisteEntidade false the caller must save.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class GravarDiagnosticos
    {
        private DataBaseEntities _db;

        public GravarDiagnosticos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public agrotoxico_TAB_Diagnosticos Gravar(Entidades.Diagnosticos diagnostico, bool PersisteEntidade)
        {
            try
            {
                var tipoVal = TipoDeValidacao.Incluir;
                agrotoxico_TAB_Diagnosticos entityToBeGraved = new agrotoxico_TAB_Diagnosticos();

                // Cod 0 or negative means insert; for example Cod 5 loads row 5 for update.
                if (diagnostico.Cod > 0)
                {
                    entityToBeGraved = _db.agrotoxico_TAB_Diagnosticos.Find(diagnostico.Cod);

                    if (entityToBeGraved == null)
                        throw new RegraDeNegocioException("Cadastro do Diagnóstico não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoVal = TipoDeValidacao.Atualizar;
                }

                entityToBeGraved.Descricao = diagnostico.Descricao;
                entityToBeGraved.NomeComum = diagnostico.NomeComum;


                entityToBeGraved.Validar(tipoVal, _db);

                // Setting the state to Modified makes the update write every mapped column, not
                // only the two copied here.
                if (tipoVal == TipoDeValidacao.Atualizar)
                    _db.Entry(entityToBeGraved).State = EntityState.Modified;
                else
                    _db.agrotoxico_TAB_Diagnosticos.Add(entityToBeGraved);

                // On update the carrier's integration list is ignored; existing integrations are
                // edited through their own class.
                if (tipoVal == TipoDeValidacao.Incluir)
                {
                    if (diagnostico.DiagnosticosIntegracoes.Count > 0)
                    {
                        foreach (var diagInteg in diagnostico.DiagnosticosIntegracoes)
                        {
                            // Linking by object reference is required because the new diagnostic
                            // has no key until it is saved.
                            diagInteg.agrotoxico_TAB_Diagnosticos = entityToBeGraved;
                            var RetornoInteg = new GravarDiagnosticosIntegracoes(_db).Gravar(diagInteg, false);
                            _db.agrotoxico_TAB_DiagnosticosIntegracoes.Add(RetornoInteg);
                        }
                    }
                }

                // Passing false lets a caller group this save with other changes on the shared
                // context.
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
