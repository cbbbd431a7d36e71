/*
 * Adds one NCM entry to a PIS/COFINS rule. It builds a new row linked either to a rule object or
 * to a rule key, validates it for insertion, adds it to the context and saves only if asked.
 * Business-rule failures are rethrown as new RegraDeNegocioException instances carrying the same
 * message.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM
{
    public class GravarRegrasPisCofinsNCM
    {
        private DataBaseEntities _db;

        public GravarRegrasPisCofinsNCM(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasPisCofinsNCM Gravar(MV_NCMRegrasPisCofins mvRegrasPisCofins, bool persisteEntidade)
        {
            try
            {
                var TAB_RegrasPisCofinsNCM = new TAB_RegrasPisCofinsNCM();
                var tipoValidacao = TipoDeValidacao.Adicionar;

                // Setting the navigation object lets the framework fill the foreign key when
                // parent and child are saved together, so this works even for a rule without a key
                // yet. Otherwise the numeric key is used as given.
                if (mvRegrasPisCofins.TAB_RegrasPisCofins != null)
                    TAB_RegrasPisCofinsNCM.TAB_RegrasPisCofins = mvRegrasPisCofins.TAB_RegrasPisCofins;
                else
                    TAB_RegrasPisCofinsNCM.CodRegrasPisCofins = mvRegrasPisCofins.CodRegrasPisCofins;

                TAB_RegrasPisCofinsNCM.NCM = mvRegrasPisCofins.NCM;
                // Validation precedes Add, so a rejected row never enters the context.
                TAB_RegrasPisCofinsNCM.Validar(tipoValidacao, _db);

                _db.TAB_RegrasPisCofinsNCM.Add(TAB_RegrasPisCofinsNCM);

                // persisteEntidade has no default here. With false, the row stays pending until
                // the caller saves the shared context.
                if (persisteEntidade)
                    _db.SaveChanges();

                // The returned row's key is filled only after a SaveChanges has run.
                return TAB_RegrasPisCofinsNCM;
            }
            catch (RegraDeNegocioException e)
            {
                // The rewrap keeps the message and sets the caught exception as the inner one.
                // Other exception types are not caught and pass through unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
