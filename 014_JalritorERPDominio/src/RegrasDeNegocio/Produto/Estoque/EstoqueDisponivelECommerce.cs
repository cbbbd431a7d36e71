/*
 * Sets up the base available-stock calculator from one e-commerce store. The store's formula and,
 * optionally, lot/grid consultation are applied at construction. Query() then limits results to
 * the companies linked to that store's stock portal.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public class EstoqueDisponivelECommerce : EstoqueDisponivel
    {
        TAB_ECommerce TAB_ECommerce;

        public EstoqueDisponivelECommerce(int codECommerce, bool consultaPorLoteGrade, DataBaseEntities db)
            : base(db)
        {
            CarregaDados(new PesquisarECommerce(db).Pesquisar(codECommerce), consultaPorLoteGrade);
        }

        public EstoqueDisponivelECommerce(TAB_ECommerce tAB_ECommerce, bool consultaPorLoteGrade, DataBaseEntities db)
            : base(db)
        {
            CarregaDados(tAB_ECommerce, consultaPorLoteGrade);
        }

        /// <summary>
        /// Both constructors call this method. The record is stored first because Query() reads it
        /// later, and it must not be null because its FormulaEstoqueDisponivel is read right away.
        /// </summary>
        private void CarregaDados(TAB_ECommerce tAB_ECommerce, bool consultaPorLoteGrade)
        {
            TAB_ECommerce = tAB_ECommerce;

            asFormula(TAB_ECommerce.FormulaEstoqueDisponivel);

            if (consultaPorLoteGrade)
                asConsultaPorLoteGrade();
        }

        public IQueryable<Entidades.EstoqueDisponivel> Query()
        {
            return Query(TAB_ECommerce.TAB_ECommerceEmpresasEstoquePortal.Select(x => x.CodEmpresas).ToList());
        }
    }
}
