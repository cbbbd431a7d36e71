/*
 * Writes cargo insurance rows through a shared context. Gravar inserts or updates one row from an
 * MV_SeguroCarga. AjustaCodMDFeSeguroCarga moves the session user's rows onto an MDFe by setting
 * CodMDFe and clearing CodUsuarios. Both methods validate each row before tracking it and save
 * only when persisteEntidade is true, so a caller can stage several changes on the same context
 * and save once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga
{
    public class GravarSeguroCarga
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Passing the caller's context lets unsaved changes from both methods be committed by the
        /// caller's own SaveChanges.
        /// </summary>
        public GravarSeguroCarga(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Gravar(MV_SeguroCarga seguroCarga, bool persisteEntidade)
        {
            TAB_MDFeSeguroCarga seguroCargaDb;
            TipoDeValidacao tipoValidacao;
            // A Cod above zero means update, and a missing row throws RegraDeNegocioException;
            // zero or negative means insert.
            if (seguroCarga.Cod > 0)
            {
                seguroCargaDb = _db.TAB_MDFeSeguroCarga.Find(seguroCarga.Cod);
                if (seguroCargaDb == null)
                    throw new RegraDeNegocioException("Nenhum seguro encontrado para edição");
                tipoValidacao = TipoDeValidacao.Alteracao;
            }
            else
            {
                seguroCargaDb = new TAB_MDFeSeguroCarga();
                tipoValidacao = TipoDeValidacao.Insercao;
                // CodUsuarios is copied only on insert, so an update keeps the stored value,
                // including the null left by AjustaCodMDFeSeguroCarga.
                seguroCargaDb.CodUsuarios = seguroCarga.CodUsuarios;
            }
            seguroCargaDb.CodMDFe = seguroCarga.CodMDFe;
            seguroCargaDb.ResponsavelSeguro = seguroCarga.ResponsavelSeguro;
            seguroCargaDb.CodClientesResponsavelSeguro = seguroCarga.CodClientesResponsavelSeguro;
            seguroCargaDb.CodClientesSeguradora = seguroCarga.CodClientesSeguradora;
            seguroCargaDb.NumeroApoliceSeguro = seguroCarga.NumeroApoliceSeguro;
            seguroCargaDb.NumeroAverbacaoSeguro = seguroCarga.NumeroAverbacaoSeguro;
            // Validation runs after all fields are copied and before the row is marked modified or
            // added.
            seguroCargaDb.Validar(tipoValidacao, _db);
            if (tipoValidacao == TipoDeValidacao.Alteracao)
                _db.Entry(seguroCargaDb).State = EntityState.Modified;
            else
                _db.TAB_MDFeSeguroCarga.Add(seguroCargaDb);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        public DataBaseEntities AjustaCodMDFeSeguroCarga(int codMDFe, bool persisteEntidade)
        {
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Alteracao;

            // ToList loads the matching rows before the loop changes them. Because CodUsuarios is
            // cleared, a second call finds none of these rows. The context is returned so the
            // caller can save it when persisteEntidade is false.
            _db.TAB_MDFeSeguroCarga
               .Where(item => item.CodUsuarios == _db.SessionUser.Cod).ToList()
               .ForEach(x =>
               {
                   x.CodMDFe = codMDFe;
                   x.CodUsuarios = null;
                   x.Validar(tipoValidacao, _db);
                   _db.Entry(x).State = EntityState.Modified;
               });

            if (persisteEntidade)
                _db.SaveChanges();

            return _db;
        }

    }
}
