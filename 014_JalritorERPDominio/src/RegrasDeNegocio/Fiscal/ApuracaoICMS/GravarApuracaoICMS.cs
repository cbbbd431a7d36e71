/*
 * Saves a month's ICMS calculation for a company, either as a fresh record with its adjustments
 * or, for the carry-forward operation, as an update of the month already stored. Gravar looks up
 * an existing row by CodEmpresas and AnoMes. It deletes that row through ExcluirApuracaoICMS when
 * recalculating, or loads it for editing otherwise. It then copies the values, validates, and
 * either adds the row plus its adjustments via GravarApuracaoICMSAjustes or marks it modified. All
 * classes share one context, and a transaction wraps the work when this call saves.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class GravarApuracaoICMS
    {
        private DataBaseEntities _db;

        public GravarApuracaoICMS(DataBaseEntities db = null)
        {
            if (db == null) { _db = new DataBaseEntities(); } else { _db = db; }
        }

        /// <summary>
        /// Selects Gravar's branch when the month already exists: ApuracaoICMS replaces it,
        /// SaldoTransportar updates it.
        /// </summary>
        public enum TipoOperacao
        {
            ApuracaoICMS = 1,
            SaldoTransportar = 2
        }


        /// <summary>
        /// Returns the tracked entity; after a save its key is filled in, otherwise it is still
        /// pending in the context.
        /// </summary>
        public TAB_ICMApuracao Gravar(Entidades.ApuracaoICMS icmApuracao, bool persisteEntidade, GravarApuracaoICMS.TipoOperacao tipoOperacao = GravarApuracaoICMS.TipoOperacao.ApuracaoICMS)
        {
            // When this call saves, the old month's deletion and the new month commit together, so
            // a failure in between leaves the old month in place.
            var transacao = persisteEntidade && _db.Database.CurrentTransaction == null ? _db.Database.BeginTransaction() : null;
            try
            {
                TAB_ICMApuracao apuracaoICMS = new TAB_ICMApuracao();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Insercao;

                // Only the key is projected, so this lookup does not load a tracked entity.
                var apuracaoExist = _db.TAB_ICMApuracao.Where(a => a.CodEmpresas == icmApuracao.CodEmpresas && a.AnoMes == icmApuracao.AnoMes)
                    .Select(a => new { Cod = (int)a.Cod }).FirstOrDefault();

                if (apuracaoExist != null && apuracaoExist.Cod > 0)
                {
                    if (tipoOperacao == TipoOperacao.ApuracaoICMS)
                    {
                        // Saved at once, so the duplicate check below no longer finds the old month.
                        // Without persisteEntidade it commits then, unless the caller holds a
                        // transaction.
                        new ExcluirApuracaoICMS(_db).Excluir(apuracaoExist.Cod, true);
                    }
                    else
                    {

                        // Loads the tracked row so the values copied below land on it rather than
                        // on a new object.
                        apuracaoICMS = _db.TAB_ICMApuracao.Find(apuracaoExist.Cod);

                        if (apuracaoICMS == null) { throw new RegraDeNegocioException("Apuração do ICMS para está empresa e período não encontrado."); }

                        // Setting Edit on the input steers both later branches: the row is marked
                        // modified instead of added, and its adjustments are not rewritten.
                        icmApuracao.Edit = true;
                        tipoDeValidacao = TipoDeValidacao.Alteracao;
                    }
                }

                // Every value is copied in both paths, but on the edit path the property flags
                // below decide which of these columns are written.
                apuracaoICMS.AnoMes = icmApuracao.AnoMes;

                apuracaoICMS.CodEmpresas = icmApuracao.CodEmpresas;
                apuracaoICMS.ValorTotalDebitos = icmApuracao.ValorTotalDebitos;
                apuracaoICMS.ValorAjustesDebitos = icmApuracao.ValorAjustesDebitos;
                apuracaoICMS.ValorTotalAjutesDebitos = icmApuracao.ValorTotalAjustesDebitos;
                apuracaoICMS.ValorEstornosCreditos = icmApuracao.ValorEstornosCreditos;
                apuracaoICMS.ValorTotalCreditos = icmApuracao.ValorTotalCreditos;
                apuracaoICMS.ValorAjustesCreditos = icmApuracao.ValorAjustesCreditos;
                apuracaoICMS.ValorTotalAjustesCreditos = icmApuracao.ValorTotalAjustesCreditos;
                apuracaoICMS.ValorEstornosDebitos = icmApuracao.ValorEstornosDebitos;
                apuracaoICMS.ValorSaldoCredorAnterior = icmApuracao.ValorSaldoCredorAnterior;
                apuracaoICMS.ValorSaldoDevedorApurado = icmApuracao.ValorSaldoDevedorApurado;
                apuracaoICMS.ValorTotalDeducoes = icmApuracao.ValorTotalDeducoes;
                apuracaoICMS.ValorIcmsRecolher = icmApuracao.ValorIcmsRecolher;
                apuracaoICMS.ValorDebitoExtraApuracao = icmApuracao.ValorDebitoExtraApuracao;
                apuracaoICMS.ValorSaldoCredorTransportar = icmApuracao.ValorSaldoCredorTransportar;
                apuracaoICMS.ValorSaldoDevedorTransportar = icmApuracao.ValorSaldoDevedorTransportar;


                // The check runs as insertion or alteration depending on which path was taken.
                apuracaoICMS.Validar(tipoDeValidacao, _db);


                if (!icmApuracao.Edit) { _db.TAB_ICMApuracao.Add(apuracaoICMS); }
                else
                {
                    // Modified state flags every column; the lines after keep the two
                    // carry-forward balances flagged and clear the listed calculated totals, so an
                    // update leaves those totals as stored.
                    _db.Entry(apuracaoICMS).State = System.Data.Entity.EntityState.Modified;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorSaldoDevedorTransportar).IsModified = true;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorSaldoCredorTransportar).IsModified = true;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorTotalDebitos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorAjustesDebitos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorTotalAjutesDebitos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorEstornosCreditos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorTotalCreditos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorAjustesCreditos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorTotalAjustesCreditos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorEstornosDebitos).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorSaldoCredorAnterior).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorSaldoDevedorApurado).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorTotalDeducoes).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorIcmsRecolher).IsModified = false;
                    _db.Entry(apuracaoICMS).Property(x => x.ValorDebitoExtraApuracao).IsModified = false;
                }


                if (!icmApuracao.Edit)
                {
                    // Each incoming adjustment is rebuilt pointing at the new parent entity, so
                    // its link comes from the navigation property rather than from a key the new
                    // row does not have yet.
                    foreach (ApuracaoICMSAjustes objAjustes in icmApuracao.AjustesICMS)
                    {
                        ApuracaoICMSAjustes apuracaoICMSAjustes = new Entidades.ApuracaoICMSAjustes
                        {
                            TAB_ICMApuracao = apuracaoICMS,
                            CodigoAjuste = objAjustes.CodigoAjuste,
                            DescricaoAjuste = objAjustes.DescricaoAjuste,
                            ValorAjuste = objAjustes.ValorAjuste,
                            TipoAjuste = objAjustes.TipoAjuste,
                            AjusteManual = objAjustes.AjusteManual,
                            ApuracaoICMSAjustesDocumentos = objAjustes.ApuracaoICMSAjustesDocumentos
                        };

                        TAB_ICMApuracaoAjustes tAB_ICMApuracaoAjustes = new GravarApuracaoICMSAjustes(_db)
                            .Gravar(apuracaoICMSAjustes, false);

                        // Adicionar diretamente ao contexo para carega em memória e satisfazer a regra where temporal
                        _db.TAB_ICMApuracaoAjustes.Add(tAB_ICMApuracaoAjustes);
                    }
                }

                // The commit follows SaveChanges; transacao is null when a caller's transaction is
                // already open, leaving its commit to that caller.
                if (persisteEntidade) { _db.SaveChanges(); transacao?.Commit(); }

                return apuracaoICMS;
            }
            catch (RegraDeNegocioException regraEx)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions propagate as they are.
                throw new RegraDeNegocioException(regraEx.Message, regraEx);
            }
            finally
            {
                // Disposing without a commit rolls the transaction back.
                transacao?.Dispose();
            }
        }

    }
}
