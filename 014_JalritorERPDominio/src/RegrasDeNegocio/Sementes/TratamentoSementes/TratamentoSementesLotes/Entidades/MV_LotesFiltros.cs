/*
 * Holds the lot search criteria for seed treatment and turns them into a LinqKit predicate over
 * MV_Lotes. Only lots with a positive Saldo are kept. The other criteria are added only when they
 * are set.
 */
using LinqKit;
using System;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades
{
    public class MV_LotesFiltros
    {
        private readonly bool _controlarProdutosLotesDetalhesEmpresas = false;
        public MV_LotesFiltros(int codEmpresas, int codProdutos, string lote, string safra, bool controlarProdutosLotesDetalhesEmpresas, int codSementesTratamentos)
        {
            CodEmpresas = codEmpresas;
            CodProdutos = codProdutos;
            CodSementesTratamentos = codSementesTratamentos;
            Lote = lote;
            Safra = safra;
            _controlarProdutosLotesDetalhesEmpresas = controlarProdutosLotesDetalhesEmpresas;
        }

        #region Properties 
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodSementesTratamentos { get; set; }
        public string Lote { get; set; }
        public string Safra { get; set; }
        #endregion

        #region MontaPredicate
        public Expression<Func<MV_Lotes, bool>> MontaPredicate()
        {
            #region Monta Predicate   
            // Starting from true and ANDing each term means that unset criteria do not narrow the
            // result.
            Expression<Func<MV_Lotes, bool>> predicate = PredicateBuilder.True<MV_Lotes>();

            // This balance rule is always applied. A lot with Saldo 0 or below never appears,
            // whatever else is passed.
            predicate = predicate.And(x => x.Saldo > 0);
            // The company filter needs both a positive code and the control flag. For example,
            // codEmpresas 5 with the flag false returns lots of every company.
            if (CodEmpresas > 0 && _controlarProdutosLotesDetalhesEmpresas)
                predicate = predicate.And(x => x.CodEmpresas == CodEmpresas);

            if (CodProdutos > 0)
                predicate = predicate.And(x => x.CodProdutos == CodProdutos);
            // The Lote criterion is compared with DescricaoLote, not with MV_Lotes.Lote, and it
            // must match exactly.
            if (!string.IsNullOrWhiteSpace(Lote))
                predicate = predicate.And(x => x.DescricaoLote == Lote);
            if (!string.IsNullOrWhiteSpace(Safra))
                predicate = predicate.And(x => x.Safra == Safra);

            return predicate;
            #endregion
        }
        #endregion
    }
}
