using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.BoaVista
{
    /// <summary>
    /// Fetches the Boa Vista payments with the access key and secret, stores them as statement
    /// entries and can settle the matching receivables.
    /// </summary>
    public class Integracao
    {
        private DataBaseEntities _db;
        private Configuracoes _configuracoes;

        public Integracao(DataBaseEntities db, string chaveAcesso, string chaveSecreta)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;

            _configuracoes = new Configuracoes();
            _configuracoes.Conciliadora = Conciliadora.BoaVista;
            _configuracoes.ChaveAcesso = chaveAcesso;
            _configuracoes.ChaveSecreta = chaveSecreta;
        }

        /// <summary>
        /// Returns the settlement's error text, or an empty string when nothing failed or nothing
        /// was to be settled.
        /// </summary>
        public string BuscarPagamentos(DateTime dataUltimaExecucao, bool BaixarTitulosAutomaticamente)
        {
            var conciliacao = new Jalritor.Integracoes.ConciliadorasCartoes.ConciliadorasCartoes(_configuracoes).BuscarDados(dataUltimaExecucao);
            new GravarConciliadorasCartoesExtratos(_db, Entidades.Enumerados.ConciliadoraCartao.BoaVista).GravarExtrato(conciliacao);

            conciliacao.TransacoesRetornos = conciliacao.TransacoesRetornos.Where(x => !x.ConciliacaoRealizada).ToList();
            if (!BaixarTitulosAutomaticamente) return string.Empty;
            return new ConciliacaoCartoes(_db).RealizaRecebimento(conciliacao);
        }
    }
}
