/*
 * Builds a deferred query over the NCM entries of one PIS/COFINS rule, ordered by their row key.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM
{
    public class ConsultarRegrasPisCofinsNCM
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when one is given, otherwise creates one.
        /// </summary>
        public ConsultarRegrasPisCofinsNCM(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// The projection fills only Cod and NCM, so CodRegrasPisCofins is 0 in every result. Cod
        /// is the row key that ExcluirRegrasPisCofinsNCM.Excluir takes. The query executes on
        /// enumeration, so _db must still be usable then.
        /// </summary>
        public IQueryable<MV_NCMRegrasPisCofins> CarregarDadosNCM(int codRegrasPisCofins)
        {
            var mvNcmRegrasPisCofins = _db.TAB_RegrasPisCofinsNCM.
                                            Where(reNCM => reNCM.CodRegrasPisCofins == codRegrasPisCofins)
                                            .OrderBy(reNCM => reNCM.Cod)
                                            .Select(reNCM =>
                                            new MV_NCMRegrasPisCofins()
                                            {
                                                Cod = reNCM.Cod,
                                                NCM = reNCM.NCM
                                            });

            return mvNcmRegrasPisCofins;
        }
    }
}
