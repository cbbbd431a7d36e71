/*
 * Holds the search criteria for seed-treatment records and turns them into a LinqKit predicate
 * over MV_TratamentoSementes. Each criterion that is set adds an AND term, and unset ones add
 * nothing. The constructor takes a company code and a company-control flag, but MontaPredicate
 * uses neither.
 */
using LinqKit;
using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.Entidades
{
    public class MV_TratamentoSementesFiltros
    {
        private readonly bool _controlarProdutosLotesDetalhesEmpresas = false;
        public MV_TratamentoSementesFiltros(int codEmpresas, List<int> codProdutos, string lote, string safra, bool controlarProdutosLotesDetalhesEmpresas, int codSementesTratamentos, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            CodEmpresas = codEmpresas;
            CodProdutos = codProdutos;
            CodSementesTratamentos = codSementesTratamentos;
            Lote = lote;
            Safra = safra;
            DataInicial = dataInicial;
            DataFinal = dataFinal;
            _controlarProdutosLotesDetalhesEmpresas = controlarProdutosLotesDetalhesEmpresas;
        }

        #region Properties 
        public int CodEmpresas { get; set; }
        public List<int> CodProdutos { get; set; }
        public int CodSementesTratamentos { get; set; }
        public string Lote { get; set; }
        public string Safra { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        #endregion

        #region MontaPredicate
        /// <summary>
        /// The predicate starts as true, so with no products, code 0, blank lot and harvest, and no
        /// dates it matches every record. The lambdas read the properties through this object.
        /// Changing a property before the query runs therefore changes the filter.
        /// </summary>
        public Expression<Func<MV_TratamentoSementes, bool>> MontaPredicate()
        {
            #region Monta Predicate   
            Expression<Func<MV_TratamentoSementes, bool>> predicate = PredicateBuilder.True<MV_TratamentoSementes>();

            // CodProdutos must not be null, because Count would throw; pass an empty list to skip
            // the product filter. For example, {3, 8} keeps records for product 3 or product 8.
            if (CodProdutos.Count > 0)
                predicate = predicate.And(x => CodProdutos.Contains(x.CodProdutos));
            if (CodSementesTratamentos > 0)
                predicate = predicate.And(x => x.CodSementesTratamentos == CodSementesTratamentos);
            if (!string.IsNullOrWhiteSpace(Lote))
                predicate = predicate.And(x => x.Lote == Lote);
            if (!string.IsNullOrWhiteSpace(Safra))
                predicate = predicate.And(x => x.Safra == Safra);
            // Both date bounds are inclusive and compare full DateTime values. For example, a
            // DataFinal at midnight excludes treatments later that same day.
            if (DataInicial != null)
                predicate = predicate.And(x => x.DataTratamento >= DataInicial);
            if (DataFinal != null)
                predicate = predicate.And(x => x.DataTratamento <= DataFinal);

            return predicate;
            #endregion
        }
        #endregion
    }
}
