/*
 * Saves a work-phase view model as a configuration entity, updating the record found by Cod when
 * Edit is set or adding a new one otherwise. Description and type are copied over and validated
 * before the entity is tracked. Saving is optional, and the tracked entity is returned.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra
{
    public class GravarFasesObra
    {
        DataBaseEntities _db;
        public GravarFasesObra(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ConfiguradorFasesObra Gravar(MV_FasesObra mvFasesObra, bool persisteEntidade)
        {
            try
            {

                TAB_ConfiguradorFasesObra fases;
                // Stays at the zero value for inserts; only the edit path sets TipoUpdate.
                TipoDeValidacao tipoValidacao = 0;

                if (mvFasesObra.Edit)
                {
                    fases = _db.TAB_ConfiguradorFasesObra.Find(mvFasesObra.Cod);

                    if (fases == null)
                        throw new RegraDeNegocioException("Fase da Obra não encontrada para ser editada.");

                    tipoValidacao = TipoDeValidacao.TipoUpdate;
                }
                else
                    fases = new TAB_ConfiguradorFasesObra();

                fases.Descricao = mvFasesObra.Descricao;
                fases.Tipo = mvFasesObra.Tipo;

                // Validation runs before the entity is attached or added, so a rejected entity
                // never enters the context.
                fases.Validar(tipoValidacao, _db);

                // An edited entity is marked Modified as a whole, so all its columns are written
                // on save.
                if (mvFasesObra.Edit)
                    _db.Entry(fases).State = EntityState.Modified;
                else
                    _db.TAB_ConfiguradorFasesObra.Add(fases);

                if (persisteEntidade)
                    _db.SaveChanges();

                return fases;
            }
            catch (RegraDeNegocioException e)
            {

                // Only business-rule exceptions are rewrapped, keeping the message and the
                // original as inner exception; any other exception passes through unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
