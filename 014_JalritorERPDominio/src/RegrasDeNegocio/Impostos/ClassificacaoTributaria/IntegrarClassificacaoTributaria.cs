/*
 * Refreshes the local tax classification table from the portal when the stored check date is
 * missing or from another month, or on demand. VerificaAlteracaoClassificacaoTributaria applies
 * the client and month checks, and ForcaAtualizacoClassificao skips them. Both run
 * RealizaIntegracao and record today's date only when it answers true. All work goes through one
 * DataBaseEntities context, whose change detection is switched off during the import and restored
 * afterwards.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.ModelTributacao;
using Jalritor.Util;
using Jalritor.Util.AppPortal.Tributacao;
using Jalritor.Util.AppPortal.Tributacao.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using static Evvavex.Util.ConversorHelper;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ClassificacaoTributaria
{
    /// <summary>
    /// Replaces the whole tributacao.TAB_ClassificacaoTributaria table with the portal's list for
    /// the session client, then, when nothing failed, records the check date in ConfGeral.
    /// </summary>
    public class IntegrarClassificacaoTributaria
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A given context is used as is, so the import's saves and the ConfGeral update reach the
        /// caller's context; null gets a new one.
        /// </summary>
        public IntegrarClassificacaoTributaria(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void VerificaAlteracaoClassificacaoTributaria()
        {
            // The fixed client EmpresaJalvoTro is never imported and gets no date written.
            if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                return;

            var dataUltimaVerificacaoClassificacaoTributaria = _db.ConfGeral.DataUltimaVerificacaoClassificacaoTributaria;
            // Only the month number is compared, so a date stored in the same month of an earlier
            // year also skips the run.
            if (!dataUltimaVerificacaoClassificacaoTributaria.HasValue || Date(dataUltimaVerificacaoClassificacaoTributaria).Month != DateTime.Now.Month)
            {
                // RealizaIntegracao swallows its exceptions and answers false, so the date is written
                // only after a successful run, and a failed one is retried on the next call.
                if (RealizaIntegracao(dataUltimaVerificacaoClassificacaoTributaria))
                    AtualizaDataUtilmaSoncronizacao();
            }
               
        }

        /// <summary>
        /// Runs even for the fixed client and within the same month.
        /// </summary>
        public void ForcaAtualizacoClassificao()
        {
            var dataUltimaVerificacaoClassificacaoTributaria = _db.ConfGeral.DataUltimaVerificacaoClassificacaoTributaria;
            if (RealizaIntegracao(dataUltimaVerificacaoClassificacaoTributaria))
                AtualizaDataUtilmaSoncronizacao();
        }
   
        private bool RealizaIntegracao(DateTime? dataUltimaVerificacaoClassificacaoTributaria)
        {
            try
            {
                _db.Configuration.AutoDetectChangesEnabled = false;

                // With no stored date, Buscar receives DateTime.MinValue.
                DateTime dataUltimaAlteracao = DateTime.MinValue;
                if (dataUltimaVerificacaoClassificacaoTributaria.HasValue)
                    dataUltimaAlteracao = dataUltimaVerificacaoClassificacaoTributaria.Value;

                List<MV_ClassificacaoTributaria> listaClassificacaoAT = new Jalritor.Util.AppPortal.Tributacao.IntegrarClassificacaoTributaria().Buscar(_db.SessionUser.CodigoCliente, dataUltimaAlteracao);
                // A null or empty answer leaves the table as it is and still counts as success, so
                // the date is written.
                if (listaClassificacaoAT != null && listaClassificacaoAT.Count > 0)
                {
                    // Runs in one transaction with the inserts. If a later insert throws, the
                    // delete is rolled back and the table keeps its previous rows.
                    using (var transacao = _db.Database.BeginTransaction())
                    {
                        // Every row is deleted, not only those that changed, so the table ends up
                        // holding exactly the portal's list.
                        _db.Database.ExecuteSqlCommand(" Delete From tributacao.TAB_ClassificacaoTributaria ");
                        foreach (MV_ClassificacaoTributaria itemAT in listaClassificacaoAT)
                        {
                            _db.tributacao_TAB_ClassificacaoTributaria.Add(new tributacao_TAB_ClassificacaoTributaria()
                            {
                                CST = itemAT.CST,
                                CSTDescricao = itemAT.CSTDescricao,
                                ClassificacaoTributaria = itemAT.ClassificacaoTributacao,
                                ClassificacaoTributariaDescricao = itemAT.ClassificacaoTributariaDescricao,
                                PercentualReducao = itemAT.PercentualReducao,
                                DataInicioVigencia = itemAT.DataInicioVigencia,
                                DataFimVigencia = itemAT.DataFimVigencia
                            });


                            // SaveChanges runs once per item inside the transaction, so each row
                            // is written as it is added.
                            _db.SaveChanges();
                        }
                        transacao.Commit();
                    }

                   
                }
                // Also reached when the portal returned nothing. Any exception, from Buscar or the
                // database, answers false instead of propagating.
                return true;
            }
            catch (RegraDeNegocioException) { return false; }
            catch (Exception) { return false; }

            finally
            {
                // Restored in finally so the shared context tracks changes normally after both
                // success and failure.
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        private void AtualizaDataUtilmaSoncronizacao()
        {
            _db.ConfGeral.DataUltimaVerificacaoClassificacaoTributaria = DateTime.Now.Date;
            // Marking the property modified explicitly makes SaveChanges write the date without
            // relying on automatic change detection.
            _db.Entry(_db.ConfGeral).Property(x => x.DataUltimaVerificacaoClassificacaoTributaria).IsModified = true;
            _db.SaveChanges();
        }
    }
}
