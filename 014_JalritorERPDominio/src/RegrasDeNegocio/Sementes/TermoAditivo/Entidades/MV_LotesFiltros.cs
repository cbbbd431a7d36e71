/*
 * Holds lot search filters and turns them into a LinqKit expression over MV_Lotes that can be
 * passed into a query. A filter left at zero or blank adds no condition.
 */
using System;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades
{
    public class MV_LotesFiltros
    {
        /// <summary>
        /// The company filter applies only when this flag, set in the constructor, is true;
        /// otherwise CodEmpresas is ignored even when it is positive.
        /// </summary>
        private readonly bool _controlarProdutosLotesDetalhesEmpresas = false;
        public MV_LotesFiltros(int codEmpresas, int codProdutos, string lote, string safra, bool controlarProdutosLotesDetalhesEmpresas)
        {
            CodEmpresas = codEmpresas;
            CodProdutos = codProdutos;
            Lote = lote;
            Safra = safra;
            _controlarProdutosLotesDetalhesEmpresas = controlarProdutosLotesDetalhesEmpresas;
        }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public string Safra { get; set; }

        public Expression<Func<MV_Lotes, bool>> MontaPredicate()
        {
            // Starting from True means every lot matches when no filter is set; for example,
            // codProdutos 5 with a blank lote and safra yields only CodProdutos == 5.
            var predicate = PredicateBuilder.True<MV_Lotes>();

            if (CodEmpresas > 0 && _controlarProdutosLotesDetalhesEmpresas)
                predicate = predicate.And(x => x.CodEmpresas == CodEmpresas);

            if (CodProdutos > 0)
                predicate = predicate.And(x => x.CodProdutos == CodProdutos);

            // Lote and Safra are compared by exact equality; whitespace-only values count as blank
            // and are skipped.
            if (!string.IsNullOrWhiteSpace(Lote))
                predicate = predicate.And(x => x.DescricaoLote == Lote);

            if (!string.IsNullOrWhiteSpace(Safra))
                predicate = predicate.And(x => x.Safra == Safra);

            return predicate;
        }
    }
}
