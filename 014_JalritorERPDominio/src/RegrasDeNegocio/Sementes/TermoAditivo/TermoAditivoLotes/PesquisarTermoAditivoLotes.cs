/*
 * Lists the lot rows saved under one additive term in the MV_Lotes shape that the screen uses. It
 * joins the lot details and the optional treatment, and it returns them marked as selected. The
 * class has no access modifier, so only code in the same assembly can use it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.TermoAditivoLotes
{
    class PesquisarTermoAditivoLotes
    {
        private readonly DataBaseEntities _db;
        public PesquisarTermoAditivoLotes(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The lots saved for the term, as the lot grid shows them: each keyed by its lot's code
        /// (the Cod GravarTermoAditivoLotes stores as CodLote), selected, with its packing and
        /// treatment data and the treatment's note.
        /// </summary>
        public List<MV_Lotes> Pesquisar(int codTermoAditivo)
        {
            // The inner join drops term rows whose lot no longer exists in
            // TAB_ProdutosLotesDetalhes. The treatment is a left join, so rows without a treatment
            // stay, with a null ObservacaoTratamento. Sorting by the row key returns lots in the
            // order they were stored.
            return (from tal in _db.TAB_SementesTermoAditivoLotes
                    join lot in _db.TAB_ProdutosLotesDetalhes on tal.CodLote equals lot.Cod
                    from tra in _db.TAB_SementesTratamentos.Where(x => x.Cod == tal.CodSementesTratamentos).DefaultIfEmpty()
                    where tal.CodTermoAditivo == codTermoAditivo
                    orderby tal.Cod
                    select new MV_Lotes
                    {
                        // Cod carries the lot's code, the value GravarTermoAditivoLotes reads. The
                        // list can therefore be sent back unchanged to save again.
                        Cod = lot.Cod,
                        CodLote = lot.Cod,
                        CodTermoAditivo = tal.CodTermoAditivo,
                        CodEmpresas = lot.CodEmpresas ?? 0,
                        CodProdutos = lot.CodProdutos ?? 0,
                        DescricaoLote = lot.Lote,
                        Safra = lot.Safra,
                        Categoria = lot.Categoria,
                        LoteSelecionado = true,
                        NumeroEmbalagensOriginal = tal.NumeroEmbalagensOriginal,
                        PesoEmbalagemOriginal = tal.PesoEmbalagemOriginal,
                        NumeroEmbalagensNovo = tal.NumeroEmbalagensNovo,
                        PesoEmbalagemNovo = tal.PesoEmbalagemNovo,
                        DataTratamento = tal.DataTratamento,
                        CodSementesTratamentos = tal.CodSementesTratamentos,
                        ObservacaoTratamento = tra.Observacao
                    }).ToList();
        }
    }
}
