/*
 * Fetches Conciltec card settlement data through the shared ConciliadorasCartoes client, records
 * every returned transaction as an extract entry, and can then settle receivables. The constructor
 * builds a Conciltec configuration from the API key. BuscarPagamentos saves the extract before it
 * filters out transactions already reconciled. Only the unreconciled remainder reaches
 * ConciliacaoCartoes, and only when automatic settlement is requested.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.ConciliadorasCartoes;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using System;
using System.Linq;
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Conciltec
{
    public class Integracao
    {
        private DataBaseEntities _db;
        private Configuracoes _configuracoes;

        public Integracao(DataBaseEntities db, string apiKey)
        {
            // A null context is replaced by a new DataBaseEntities created here.
            if (db == null) _db = new DataBaseEntities();
            else _db = db;

            _configuracoes = new Configuracoes();
            _configuracoes.Conciliadora = Conciliadora.Conciltec;
            _configuracoes.ChaveAcesso = apiKey;

        }

        public void BuscarPagamentos(DateTime dataUltimaExecucao, bool BaixarTitulosAutomaticamente)
        {
            var conciliacao = new Jalritor.Integracoes.ConciliadorasCartoes.ConciliadorasCartoes(_configuracoes).BuscarDados(dataUltimaExecucao);
            new GravarConciliadorasCartoesExtratos(_db, Entidades.Enumerados.ConciliadoraCartao.Conciltec).GravarExtrato(conciliacao);

            // Reconciled transactions are already stored by then, so they stay in the extract but
            // are never settled a second time.
            conciliacao.TransacoesRetornos = conciliacao.TransacoesRetornos.Where(x => !x.ConciliacaoRealizada).ToList();
            if (BaixarTitulosAutomaticamente) new ConciliacaoCartoes(_db).RealizaRecebimento(conciliacao);
        }
    }
}
