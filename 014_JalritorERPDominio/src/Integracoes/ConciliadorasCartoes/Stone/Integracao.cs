/*
 * Fetches Stone settlement data through the shared ConciliadorasCartoes client and stores it as
 * extract entries, stamping each one with the CNPJ of the given company. Stone payments are passed
 * through AjustaTransacoesStone. If automatic settlement is on, the transactions that adjustment
 * returns are settled.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.ConciliadorasCartoes;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Stone
{
    internal sealed class Integracao
    {
        private DataBaseEntities _db;
        private Configuracoes _configuracoes;

        public Integracao(DataBaseEntities db, string chaveAcesso, string chaveSecreta, string CodigoIndentificador)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;

            _configuracoes = new Configuracoes();
            _configuracoes.Conciliadora = Conciliadora.Stone;
            _configuracoes.ChaveAcesso = chaveAcesso;
            _configuracoes.ChaveSecreta = chaveSecreta;
            _configuracoes.CodigoIndentificador = CodigoIndentificador;

        }

        public void BuscarPagamentos(DateTime dataUltimaExecucao, bool BaixarTitulosAutomaticamente, int codEmpresa)
        {
            var conciliacao = new Jalritor.Integracoes.ConciliadorasCartoes.ConciliadorasCartoes(_configuracoes).BuscarDados(dataUltimaExecucao);
            var conciliadorasCartoesExtratos = new GravarConciliadorasCartoesExtratos(_db, Entidades.Enumerados.ConciliadoraCartao.Stone);
            // The company lookup and the extract write are skipped when no transactions came back
            // or the list is null.
            if (conciliacao.TransacoesRetornos?.Count > 0)
			{
                // If no company has this code, the CNPJ is null, and the null value is still
                // written onto every transaction.
                var cnpjEmp = _db.TAB_Empresas.Where(emp => emp.Cod == codEmpresa).Select(emp => emp.CNPJ).FirstOrDefault();
                conciliacao.TransacoesRetornos?.ForEach(x => x.CNPJEmpresa = cnpjEmp);
                conciliadorasCartoesExtratos.GravarExtrato(conciliacao);
            }

            if (conciliacao.PagamentosStone?.Count > 0)
            {
                // Settlement uses the adjusted result from the out parameter, not the raw
                // transactions saved above.
                conciliadorasCartoesExtratos.AjustaTransacoesStone(conciliacao.PagamentosStone, out ConciliacaoExtratoRetorno transacoesRetorno);

                if (BaixarTitulosAutomaticamente && transacoesRetorno?.TransacoesRetornos?.Count > 0)
                    new ConciliacaoCartoes(_db).RealizaRecebimento(transacoesRetorno);
            }

        }

    }
}
