/*
 * Fills Telerik combo boxes with the row/column grade types of products, queried through the
 * shared db context and bound via RadComboBoxHelper.MontaComboBox. MontaComboProdutosGradeTipo
 * lists the whole cells of a product's grade and can narrow them to those with positive stock in a
 * company. The Linha and Coluna variants list the distinct row or column labels of a grade.
 */
using Jalritor.ERP.Dominio;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.Util.UI;
using System.Data.Entity;
using System.Linq;
using Telerik.Web.UI;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {

        #region PRODUTOS GRADE TIPO

        public void MontaComboProdutosGradeTipo(Telerik.Web.UI.RadComboBox drlCodProdutosGradeTipo, int codProdutos, int codEmpresas, bool branco = false, bool mostrarTodasGradesProduto = true, int tipoEstoque = 0)
        {
            // Each cell's Cod, as a string, becomes the Lote key used for the stock join and as
            // the combo value. The displayed text joins the row and column labels, e.g. "P /
            // Azul".
            var estoqueProdutoGrade = db.TAB_ProdutosGradeTipo
                .Where(tipo => tipo.CodProdutosGrade == db.TAB_Produtos.Where(prod => prod.Cod == codProdutos).Select(prod => prod.CodProdutosGrade).FirstOrDefault())
                .OrderBy(tipo => tipo.OrdemLinha).ThenBy(tipo => tipo.OrdemColuna)
                .Select(tipo => new GradeTipo
                {
                    Lote = tipo.Cod.ToString(),
                    Grade = tipo.Linha + " / " + tipo.Coluna,
                    CodProdutos = codProdutos,
                    CodEmpresas = codEmpresas,
                    OrdemLinha = tipo.OrdemLinha ?? 0,
                    OrdemColuna = tipo.OrdemColuna ?? 0
                });

            if (!mostrarTodasGradesProduto)
            {
                // Keeps only cells with a matching lot in the stock view for this product and
                // company whose current stock is above zero. A tipoEstoque of 0 accepts any stock
                // type. Distinct drops repeats when several view rows match one cell.
                estoqueProdutoGrade = estoqueProdutoGrade
                    .Join(db.VIEW_ProdutosEstoqueLote, q => new { q.CodProdutos, q.CodEmpresas, q.Lote }, estLote => new { estLote.CodProdutos, estLote.CodEmpresas, estLote.Lote },
                        (q, estLote) => new { q, estLote })
                    .Where(item => item.estLote.EstoqueAtual > (decimal)0 && (tipoEstoque > 0 ? (int)item.estLote.TipoEstoque == tipoEstoque : true))
                    .Select(item => item.q)
                    .Distinct();
            }

            // Distinct does not guarantee row order, so the row-then-column sort is applied again
            // here.
            estoqueProdutoGrade = estoqueProdutoGrade.OrderBy(x => x.OrdemLinha).ThenBy(x => x.OrdemColuna);

            RadComboBoxHelper.MontaComboBox(drlCodProdutosGradeTipo, estoqueProdutoGrade.ToList<object>(), branco, "Lote", "Grade", false);
        }

        public void MontaComboProdutosGradeTipoLinha(Telerik.Web.UI.RadComboBox drlCodProdutosGradeTipo, int codProdutosGrade, bool branco)
        {
            // Cod and Descricao both hold the row label, so the combo value is the label itself,
            // not a key.
            var estoqueProdutoGrade = db.TAB_ProdutosGradeTipo
                .Where(tipo => tipo.CodProdutosGrade == codProdutosGrade)
                .OrderBy(tipo => tipo.OrdemLinha)
                .Select(tipo => new { 
                    Cod = tipo.Linha,
                    Descricao = tipo.Linha
                }).Distinct();

            RadComboBoxHelper.MontaComboBox(drlCodProdutosGradeTipo, estoqueProdutoGrade.ToList<object>(), branco, "Cod", "Descricao", false);
        }

        public void MontaComboProdutosGradeTipoColuna(Telerik.Web.UI.RadComboBox drlCodProdutosGradeTipo, int codProdutosGrade, bool branco)
        {
            // Same as the row variant, but with column labels ordered by OrdemColuna.
            var estoqueProdutoGrade = db.TAB_ProdutosGradeTipo
                .Where(tipo => tipo.CodProdutosGrade == codProdutosGrade)
                .OrderBy(tipo => tipo.OrdemColuna)
                .Select(tipo => new { 
                    Cod = tipo.Coluna,
                    Descricao = tipo.Coluna
                }).Distinct();
                
            RadComboBoxHelper.MontaComboBox(drlCodProdutosGradeTipo, estoqueProdutoGrade.ToList<object>(), branco, "Cod", "Descricao", false);
        }

        #endregion
    }
}
