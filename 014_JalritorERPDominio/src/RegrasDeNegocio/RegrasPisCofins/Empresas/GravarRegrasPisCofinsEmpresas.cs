/*
 * Creates the link row between a PisCofins rule and a company from an
 * MV_EmpresasOperacaoRegrasPisCofins. It validates the row and adds it to the data context, and
 * saves at once only if the caller asks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas
{
    public class GravarRegrasPisCofinsEmpresas
    {
        private DataBaseEntities _db;

        public GravarRegrasPisCofinsEmpresas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// The rule is attached through its navigation entity when one is given, and by
        /// CodRegrasPisCofins otherwise. Validar runs before Add, so if it throws the entity is not
        /// added. With persisteEntidade false the caller must call SaveChanges on the same context
        /// later.
        /// </summary>
        public TAB_RegrasPisCofinsEmpresas Gravar(MV_EmpresasOperacaoRegrasPisCofins mvRegrasPisCofinsEmpresas, bool persisteEntidade)
        {
            try
            {
                var regrasPisCofinsEmpresas = new TAB_RegrasPisCofinsEmpresas();

                {
                    var tipoDeValidacao = TipoDeValidacao.Salvar;

                    if (mvRegrasPisCofinsEmpresas.TAB_RegrasPisCofins != null)
                        regrasPisCofinsEmpresas.TAB_RegrasPisCofins = mvRegrasPisCofinsEmpresas.TAB_RegrasPisCofins;
                    else
                        regrasPisCofinsEmpresas.CodRegrasPisCofins = mvRegrasPisCofinsEmpresas.CodRegrasPisCofins;

                    regrasPisCofinsEmpresas.CodEmpresas = mvRegrasPisCofinsEmpresas.CodEmpresas;

                    regrasPisCofinsEmpresas.Validar(tipoDeValidacao, _db);
                    _db.TAB_RegrasPisCofinsEmpresas.Add(regrasPisCofinsEmpresas);
                    if (persisteEntidade) _db.SaveChanges();
                }

                return regrasPisCofinsEmpresas;
            }
            catch (RegraDeNegocioException e)
            {
                // Business-rule errors are thrown again as a new exception with the same message
                // and the original as inner exception.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
