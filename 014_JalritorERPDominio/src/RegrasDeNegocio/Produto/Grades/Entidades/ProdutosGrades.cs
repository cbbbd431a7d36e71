/*
 * View models returned by the grid query: one MV_ProdutosGrades per grid, each holding its type
 * rows as MV_ProdutosGradesTipos with their Linha and Coluna values.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Grades.Entidades
{
    public class MV_ProdutosGradesTipos
    {
        public int Cod { get; set; }
        public string Linha { get; set; }
        public string Coluna { get; set; }
    }

    public class MV_ProdutosGrades
    {
        public MV_ProdutosGrades() { }
        public int Cod { get; set; }
        public bool Ativo { get; set; }
        public string Descricao { get; set; }
        public string DescricaoLinha { get; set; }
        public string DescricaoColuna { get; set; }
        /// <summary>
        /// Kept as a query, so reading it needs the originating context to still be open.
        /// </summary>
        public IQueryable<MV_ProdutosGradesTipos> ProdutosGradesTipos { get; set; }
    }
}
