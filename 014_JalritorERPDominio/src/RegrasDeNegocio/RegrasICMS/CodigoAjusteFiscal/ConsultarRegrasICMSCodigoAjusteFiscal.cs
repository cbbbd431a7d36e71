/*
 * Reads the adjustment-code rows of an ICMS rule from TAB_RegrasICMSCodigoAjusteFiscal and maps
 * them onto MV_CodigoAjusteFiscalRegrasICMS view models. One method returns a deferred, ordered
 * query of every row belonging to a rule, and the other runs at once and returns a single row
 * found by its Cod. Both read through the one context held in _db, which the constructor sets.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal
{
    /// <summary>
    /// Classe responsável pela consultar de dados da regra ICMS Cod de ajuste
    /// </summary>
    public class ConsultarRegrasICMSCodigoAjusteFiscal
    {
        /// <summary>
        /// Shared by both queries. A query returned by CarregarDadosCodigoAjusteFiscalRegras stays
        /// bound to this context, so the context must still be alive when the caller enumerates it.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// The parameter defaults to null. In that case the instance creates its own
        /// DataBaseEntities instead of sharing a caller's context.
        /// </summary>
        public ConsultarRegrasICMSCodigoAjusteFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Nothing runs here. The IQueryable is only sent to the database when enumerated, so a
        /// caller can add filters or paging that are translated into the same query. A rule with no
        /// adjustment codes gives an empty sequence, not null.
        /// </summary>
        public IQueryable<MV_CodigoAjusteFiscalRegrasICMS> CarregarDadosCodigoAjusteFiscalRegras(int codRegrasICMS)
        {
            IQueryable<MV_CodigoAjusteFiscalRegrasICMS> dadosCodigoAjusteFiscal = _db.TAB_RegrasICMSCodigoAjusteFiscal
                                        .Where(reCAF => reCAF.CodRegrasICMS == codRegrasICMS)
                                        .OrderBy(reCAF => reCAF.Cod)
                                        .Select(reCAF => new MV_CodigoAjusteFiscalRegrasICMS
                                        {
                                            Cod = reCAF.Cod,
                                            CodigoAjusteFiscal = reCAF.CodigoAjusteFiscal,
                                            AliquotaCreditoAjuste = reCAF.AliquotaCreditoAjuste,
                                            CodRegrasICMS = reCAF.CodRegrasICMS
                                        });

            return dadosCodigoAjusteFiscal;
        }

        /// <summary>
        /// FirstOrDefault runs the query immediately. It returns null when no row has this Cod, so
        /// callers must check for null before using the result.
        /// </summary>
        public MV_CodigoAjusteFiscalRegrasICMS CarregarDadosCodigoAjusteFiscal(int cod)
        {
            MV_CodigoAjusteFiscalRegrasICMS dadosCodigoAjusteFiscal = _db.TAB_RegrasICMSCodigoAjusteFiscal
                                      .Where(reCAF => reCAF.Cod == cod)
                                      .Select(reCAF => new MV_CodigoAjusteFiscalRegrasICMS
                                      {
                                          Cod = reCAF.Cod,
                                          CodigoAjusteFiscal = reCAF.CodigoAjusteFiscal,
                                          AliquotaCreditoAjuste = reCAF.AliquotaCreditoAjuste,
                                          CodRegrasICMS = reCAF.CodRegrasICMS
                                      }).FirstOrDefault();

            return dadosCodigoAjusteFiscal;
        }

    }
}
