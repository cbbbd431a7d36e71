/*
 * Builds card-sale data from notes, sends it to a card reconciliation service, flags the accepted
 * notes as integrated and returns a readable message for each rejected item. EnviarDadosNotas
 * builds and sends the payload, then splits the replies. It hands the accepted ones to
 * AtualizaNotasIntegradas, which uses the same database context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ConciliadorasCartoes;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.BoaVista
{
    internal partial class IntegracaoNotas
    {
        private readonly DataBaseEntities _db;
        private readonly Configuracoes _configuracoes;

        public IntegracaoNotas(DataBaseEntities db, string chaveAcesso, string chaveSecreta)
        {
            // When no context is passed, a new one is created for this instance.
            _db = db ?? new DataBaseEntities();
            _configuracoes = new Configuracoes
            {
                Conciliadora = Conciliadora.Bin,
                ChaveAcesso = chaveAcesso,
                ChaveSecreta = chaveSecreta
            };
        }

        public List<string> EnviarDadosNotas(List<int> codEmpresas, List<int> codBandeiras, DateTime dataBase)
        {
            var vendas = MontaClasseEnvioNotas(codEmpresas, codBandeiras, dataBase);
            var vendasRetorno = new global::Jalritor.Integracoes.ConciliadorasCartoes.ConciliadorasCartoes(_configuracoes).EnviarDados(vendas);
            var vendasNaoIntegradas = vendasRetorno.Where(x => !x.Integrado).ToList();
            // A document counts as integrated only if none of its returned items failed; if
            // document 7 returns one accepted item and one rejected item, it stays unflagged.
            var vendasIntegradas = vendasRetorno.Where(x => x.Integrado && !vendasNaoIntegradas.Select(y => y.IdDocumento).Contains(x.IdDocumento)).ToList();
            AtualizaNotasIntegradas(vendasIntegradas);
            var retorno = new List<string>();
            if (vendasNaoIntegradas.Any())
            {
                var codNotasNaoIntegradas = vendasNaoIntegradas.Select(x => x.IdDocumento).ToList();
                // One query joins notes with their companies to fetch the note number and company
                // description for every failed document at once.
                var notasNaoIntegradas = _db.TAB_Notas.Join(_db.TAB_Empresas, nt => nt.CodEmpresas, emp => emp.Cod, (nt, emp) => new { nt, emp }).Where(h => codNotasNaoIntegradas.Contains(h.nt.Cod)).Select(h => new { CodNotas = h.nt.Cod, h.nt.NumeroNota, Empresa = h.emp.Descricao }).ToList();
                foreach (var venda in vendasNaoIntegradas)
                {
                    var notaNaoIntegrada = notasNaoIntegradas.Where(x => x.CodNotas == venda.IdDocumento).FirstOrDefault();
                    retorno.Add($"Mensagem: {venda.Mensagem} | Empresa: {notaNaoIntegrada.Empresa} | Nota Número: {notaNaoIntegrada.NumeroNota}");
                }
            }
            return retorno;
        }

        private void AtualizaNotasIntegradas(List<VendasRetorno> vendasIntegradas)
        {
            // Empty input returns before any query or save.
            if (!vendasIntegradas.Any()) return;
            try
            {
                var codNotas = vendasIntegradas.Select(x => x.IdDocumento).ToList();
                var notas = _db.TAB_Notas.Where(nt => codNotas.Contains(nt.Cod)).ToList();
                // Change detection is off during the loop, so each entry is marked modified by
                // hand for SaveChanges to write the flag; the finally block turns detection back
                // on even when saving fails.
                _db.Configuration.AutoDetectChangesEnabled = false;
                foreach (var nt in notas)
                {
                    _db.Entry(nt).State = System.Data.Entity.EntityState.Modified;
                    _db.Entry(nt).Property(x => x.IntegradaConciliadorasCartoes).IsModified = true;
                    nt.IntegradaConciliadorasCartoes = true;
                }
                _db.SaveChanges();
            }
            catch (Exception ex)
            {
                // Failures are rethrown as a plain Exception carrying only the original message.
                throw new Exception(ex.Message);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }
    }
}
