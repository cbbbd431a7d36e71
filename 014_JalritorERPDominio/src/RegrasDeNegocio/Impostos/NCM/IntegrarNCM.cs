using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.NCM
{
    /// <summary>
    /// Keeps TAB_NCM in step with the web service, one state at a time, for every state where a
    /// company of this database has its city.
    /// </summary>
    public class IntegrarNCM
    {

        /// <summary>
        /// Context shared with the caller. SaveChanges here also commits any other pending changes
        /// it tracks.
        /// </summary>
        private DataBaseEntities db = null;

        public IntegrarNCM(DataBaseEntities db)
        {
            this.db = db;
        }

        public void VerificaAlteracaoNCM()
        {

            //Como o conceito de integração de tabelas do IBPT vai mudar por conta da integração da resolução do WebService em nivel de estado
            //O cliente de la nunca será segregado para integração dos dados de NCM visto que trata-se de uma informação de importancia global/
            //nacional.
            if (db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                return;

            // Runs once a month, and again after a failed run. Only the month number is compared,
            // not the year.
            if (db.ConfGeral.DataUltimaVerificacaoNCM == null || this.db.ConfGeral.DataUltimaVerificacaoNCM.Value.Month != DateTime.Now.Month)
            {
                // RealizaIntegracao answers false on any exception, so the date is stamped only
                // when no error occurred, and a failed run is retried on the next call.
                if (this.RealizaIntegracao())
                    AtualizaDataUtilmaSoncronizacao();
            }
        }

        /// <summary>
        /// Loads a state only while it has no rows. A state with rows is left to the monthly check.
        /// </summary>
        public void VerificaAlteracaoNCM(string UF)
        {
            if (db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                return;

            var consulta = db.TAB_NCM.Where(x => x.UF.Equals(UF));

            if (!consulta.Any())   //Tabela vazia, jaque somente é criado o registro que não tem valor se ele vem do web service
                this.RealizaIntegracao(UF);
        }

        /// <summary>
        /// Este método força o ERP a fazer a atualização dos NCM
        /// </summary>
        public void FornaAtualizacoNCM()
        {
            if (this.RealizaIntegracao())
                AtualizaDataUtilmaSoncronizacao();
        }


        /// <summary>
        /// Empty UF means every state found for the companies; otherwise only that state. False
        /// when an error stopped it.
        /// </summary>
        private bool RealizaIntegracao(string UF = "")
        {
            try
            {
                // Off during the Add loop and restored in finally, so an early return or an
                // exception still turns it back on.
                this.db.Configuration.AutoDetectChangesEnabled = false;

                var empresas = this.db.TAB_Empresas;
                var cidades = this.db.TAB_Cidades;

                // Faz a consulta de quais estados devem ser pesquisados os NCM
                var consulta = from emp in empresas
                               join cid in cidades on emp.CodCidades equals cid.Cod
                               group new { cid, emp } by new { Estado = cid.Estado } into g
                               select new { UF = g.Key.Estado };

                if (!string.IsNullOrEmpty(UF))
                    consulta = consulta.Where(x => x.UF.Equals(UF));

                // One entry per distinct state, since the query groups by Estado.
                var estados = consulta.ToList();

                if (estados == null || estados.Count == 0)
                    return true;

                // A null or empty result leaves the state's rows untouched. A non-empty one
                // deletes and replaces them all.
                foreach (var estado in estados)
                {
                    // When the state has no rows this is DateTime.MinValue.
                    DateTime dataUltimaConsulta = db.TAB_NCM.Where(x => x.UF.Equals(estado.UF)).Select(x => x.DataUltimaAlteracao).FirstOrDefault().GetValueOrDefault();

                    //Consulta os NCM  ser atualizados
                    List<IntegrarNCMIBPT.NCMIBPT> atualizacoesNCM = new IntegrarNCMIBPT().Buscar(this.db.SessionUser.CodigoCliente, estado.UF, dataUltimaConsulta);

                    //Verifica se houve atualização
                    if (atualizacoesNCM != null && atualizacoesNCM.Count > 0)
                    {
                        using (var transacao = db.Database.BeginTransaction())
                        {
                            try
                            {
                                //Elimina os dados do estado
                                db.Database.ExecuteSqlCommand("Delete From TAB_NCM Where UF = {0}", estado.UF);
                                //Grava as informações de NCM
                                foreach (IntegrarNCMIBPT.NCMIBPT novoNCM in atualizacoesNCM)
                                {
                                    this.db.TAB_NCM.Add(new TAB_NCM()
                                    {
                                        Chave = novoNCM.Chave,
                                        NCM = novoNCM.NCM,
                                        Descricao = novoNCM.Descricao,
                                        Tipo  = novoNCM.Tipo,
                                        UF = novoNCM.UF,
                                        AliquotaMunicipal = novoNCM.AliquotaMunicipal,
                                        AliquotaEstadual = novoNCM.AliquotaEstadual,
                                        AliquotaFederal = novoNCM.AliquotaFederal,
                                        AliquotaFederalImportacao = novoNCM.AliquotaFederalImportacao,
                                        Fonte = novoNCM.Fonte,
                                        DataUltimaAlteracao = novoNCM.DataUltimaAlteracao
                                    });

                                    // Saved per row inside the state's transaction, which is
                                    // committed only once every row is in.
                                    this.db.SaveChanges();
                                }
                                transacao.Commit();
                            }
                            catch
                            {
                                // The rows still pending are dropped from the shared context,
                                // so no later save writes them.
                                foreach (var entrada in db.ChangeTracker.Entries<TAB_NCM>().Where(x => x.State == EntityState.Added).ToList())
                                    entrada.State = EntityState.Detached;
                                throw;
                            }
                        }
                    }
                }
                return true;
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException)
            {
                return false;
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                this.db.Configuration.AutoDetectChangesEnabled = true;
            }
        }

        /// <summary>
        /// Atualiza a data de ultima sincronização de NCM.
        /// </summary>
        private void AtualizaDataUtilmaSoncronizacao()
        {
            this.db.ConfGeral.DataUltimaVerificacaoNCM = DateTime.Now.Date;
            // Flags the column explicitly so the update is sent whether or not change tracking
            // picked up the assignment.
            this.db.Entry(this.db.ConfGeral).Property(x => x.DataUltimaVerificacaoNCM).IsModified = true;
            this.db.SaveChanges();
        }
    }


}
