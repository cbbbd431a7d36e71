/*
 * Reads data for the additive-term screen from one data context. It returns a treatment's note by
 * the treatment's code. It also loads lots from TAB_ProdutosLotesDetalhes as MV_Lotes rows,
 * narrowed by a predicate that the caller builds.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo
{
    public class ConsultarTermoAditivo
    {
        private readonly DataBaseEntities _db;
        public ConsultarTermoAditivo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        public string RetornaTratamentoObservacao(int codSementesTratamentos)
        {
            // FirstOrDefault gives null when no treatment has this code, so callers can receive a
            // null note.
            var tratamentoObservacao = _db.TAB_SementesTratamentos.Where(tra => tra.Cod == codSementesTratamentos)
                                                .Select(tra => tra.Observacao).FirstOrDefault();
            return tratamentoObservacao;
        }
        public List<MV_Lotes> CarregarDados(MV_LotesFiltros filtrosLotes)
        {
            // The rows are projected before filtering, so the filter's predicate tests MV_Lotes
            // fields. Null company or product codes become 0 here, so such lots fail any filter on
            // a positive code.
            var lotes = _db.TAB_ProdutosLotesDetalhes.Select(nd => new MV_Lotes()
            {
                Cod = nd.Cod,
                CodEmpresas = nd.CodEmpresas ?? 0,
                CodProdutos = nd.CodProdutos ?? 0,
                DescricaoLote = nd.Lote,
                Safra = nd.Safra,
            });
            lotes = lotes.AsExpandable().Where(filtrosLotes.MontaPredicate());
            return lotes.ToList();
        }
    }
}
