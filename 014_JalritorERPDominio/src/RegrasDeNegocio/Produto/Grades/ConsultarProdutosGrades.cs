/*
 * Builds a deferred query that turns each product grid row into an MV_ProdutosGrades and nests,
 * for each grid, a subquery over the grid type rows whose CodProdutosGrade matches its Cod.
 * Nothing runs until the caller enumerates the result, so the context in _db must still be open at
 * that point.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Grades.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Grades
{
    public class ConsultarProdutosGrades
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no argument the instance creates and owns its own context; passing one lets several
        /// queries share it.
        /// </summary>
        public ConsultarProdutosGrades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public IQueryable<MV_ProdutosGrades> CarregarDados()
        {
            // A null Ativo becomes false, and ProdutosGradesTipos stays a query over the same
            // context rather than a loaded list.
            return _db.TAB_ProdutosGrade
                .Select(g => new MV_ProdutosGrades() {
                    Cod = g.Cod,
                    Ativo = g.Ativo ?? false,
                    Descricao = g.Descricao,
                    DescricaoLinha = g.DescricaoLinha,
                    DescricaoColuna = g.DescricaoColuna,
                    ProdutosGradesTipos = _db.TAB_ProdutosGradeTipo
                                        .Where(gt => gt.CodProdutosGrade == g.Cod)
                                        .Select(gt => new MV_ProdutosGradesTipos() {
                                            Cod = gt.Cod,
                                            Linha = gt.Linha,
                                            Coluna = gt.Coluna
                                        })
                });
        }
    }
}
