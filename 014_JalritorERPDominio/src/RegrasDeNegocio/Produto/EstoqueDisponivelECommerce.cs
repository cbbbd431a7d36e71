/*
 * Specialises the available-stock query for one e-commerce channel. Either constructor takes the
 * channel record, applies its FormulaEstoqueDisponivel, and can switch the query to per-lot/grid
 * grouping. Query then limits the base query to the companies listed in the channel's
 * CodEmpresasEstoque.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public class EstoqueDisponivelECommerce : EstoqueDisponivel
    {
        private TAB_ECommerce TAB_ECommerce;

        public EstoqueDisponivelECommerce(int codECommerce, bool consultaPorLoteGrade, DataBaseEntities db)
            :base(db)
        {
            // Looks the channel up by code on the same context before loading it.
            CarregaDados(new PesquisarECommerce(db).Pesquisar(codECommerce), consultaPorLoteGrade);
        }

        public EstoqueDisponivelECommerce(TAB_ECommerce tAB_ECommerce, bool consultaPorLoteGrade, DataBaseEntities db)
            :base(db)
        {
            CarregaDados(tAB_ECommerce, consultaPorLoteGrade);
        }

        private void CarregaDados(TAB_ECommerce tAB_ECommerce, bool consultaPorLoteGrade)
        {
            TAB_ECommerce = tAB_ECommerce;

            // The formula must be applied before the lot/grid option, and both must be set before
            // Query is called.
            asFormula(TAB_ECommerce.FormulaEstoqueDisponivel);

            if (consultaPorLoteGrade)
                asConsultaPorLoteGrade();
        }

        public new IQueryable<Entidades.EstoqueDisponivel> Query()
        {
            // CodEmpresasEstoque is a comma-separated list: for example, "1,3" becomes [1, 3], and
            // int.Parse throws on a blank or non-numeric entry. Because this method uses new, it
            // hides the base Query rather than overriding it, so a caller holding a base-typed
            // reference gets the base method.
            return base.Query(Array.ConvertAll(TAB_ECommerce.CodEmpresasEstoque.Split(','), int.Parse).ToList());
        }
    }
}
