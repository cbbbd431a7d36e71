/*
 * Fills a Telerik combo box with the lots of one product in one company that have positive current
 * stock. Available balances come from a lot-grade stock query, and lot details (validity,
 * germination-test validity, sieve, packaging) come from a left join of the stock-by-lot view to
 * the lot-details table. The details can be filtered by stock type and, for some product groups,
 * by packaging. Rows are ordered by lot when the product group's classification is 2, and by
 * validity otherwise. Each row becomes a text label; the lot code is the item value.
 */
using Telerik.Web.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.UI;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        /// <summary>
        ///     Monta RadComboBox de Produtos Lotes
        /// </summary>
        /// <param name="comboBox">RadComboBox em questão.</param>
        /// <param name="CodProdutos">Código do Produto.</param>
        /// <param name="CodEmpresas">Código da Empresa.</param>
        /// <param name="Branco">Caso queira uma linha em branco inicial no carregamento da combobox.</param>
        /// <param name="TipoEstoque">Codigo do tipo de estoque caso queira filtrar.</param>
        /// <param name="MostraQuantidade">Indica se deseja que a quantidade apareça juntamente com o lote</param>
        public void MontaComboBoxProdutosLotes(Telerik.Web.UI.RadComboBox comboBox, int CodProdutos, int CodEmpresas, bool Branco = false, int TipoEstoque = 0, bool MostraQuantidade = false, int codEmbalagens = 0)
        {
            // Decides whether lot details must also match the company, or only the lot and
            // product, in the join below.
            bool ControlarProdutosLotesDetalhesEmpresas = ConversorHelper.Bool(db.ConfGeral.ControlarProdutosLotesDetalhesEmpresas);

            // Per-lot available balances for this company and product; it is loaded into memory
            // once and searched again for every combo row.
            var queryEstoquePorLote = new Produto.Estoque.EstoqueDisponivel(db).asConsultaPorLoteGrade().Query(CodEmpresas).Where(x => x.CodProdutos == CodProdutos);
            var lstPorLote = queryEstoquePorLote.ToList();

            // SelectMany with DefaultIfEmpty keeps stock rows that have no matching detail row. A
            // null validity becomes DateTime.MinValue, which later marks "no validity". Grouping
            // on every selected field removes duplicate joined rows.
            var queryLoteDetalhe = db.VIEW_ProdutosEstoqueLote.SelectMany(est => db.TAB_ProdutosLotesDetalhes.Where(l => l.Lote == est.Lote && l.CodProdutos == est.CodProdutos && (ControlarProdutosLotesDetalhesEmpresas ? l.CodEmpresas == est.CodEmpresas : true)).DefaultIfEmpty(), (est, l) => new { est, l }).Where(e => e.est.CodProdutos == CodProdutos && e.est.CodEmpresas == CodEmpresas && e.est.EstoqueAtual > 0 && e.est.Lote != "")
                .GroupBy(e => new
                {
                    e.est.Lote,
                    CodProduto = e.est.CodProdutos,
                    CodLotesDetalhes = e.l.Cod,
                    e.l.Validade,
                    e.l.ValidadeTesteGerminacao,
                    e.est.EstoqueAtual,
                    e.est.TipoEstoque,
                    e.l.CodEmbalagens,
                    e.l.CodProdutosPeneiras
                })
                .Select(e => new
                {
                    Validade = e.Key.Validade ?? DateTime.MinValue,
                    ValidadeTesteGerminacao = e.Key.ValidadeTesteGerminacao,
                    EstoqueAtual = e.Key.EstoqueAtual,
                    Lote = e.Key.Lote,
                    TipoEstoque = e.Key.TipoEstoque,
                    EstoqueDisponivel = 0m,
                    CodEmbalagens = e.Key.CodEmbalagens,
                    Embalagens = ((e.Key.CodEmbalagens ?? 0) > 0 ? db.TAB_Embalagens.Where(x => x.Cod == e.Key.CodEmbalagens).Select(x => x.Descricao).FirstOrDefault() : ""),
                    ProdutosPeneiras = (e.Key.CodProdutosPeneiras > 0 ? db.TAB_ProdutosPeneiras.Where(x => x.Cod == e.Key.CodProdutosPeneiras).Select(x => x.Descricao).FirstOrDefault() : "")
                });

            //Filtro por tipo de estoque
            if (TipoEstoque > 0) queryLoteDetalhe = queryLoteDetalhe.Where(x => x.TipoEstoque == TipoEstoque);


            //Filtro se produto precisa ter as embalagens bloqueadas
            var produtoGrupo = db.TAB_Produtos
                .Join(db.TAB_ProdutosGrupos, prod => prod.CodProdutosGrupos, prodg => prodg.Cod, (prod, prodg) => new { prod, prodg }).Where(pg => pg.prod.Cod == CodProdutos)
                .Select(x => new { ProdutoRequerBloqueioEmbalagem = ((x.prodg.BloquearVendasQuantidadesDiferentesEmbalagem == true) && ((int?)x.prodg.Classificacao == 2) && x.prodg.UtilizaControleDeEmbalagens == true), Classificacao = (x.prodg.Classificacao ?? (byte)0) })
                .FirstOrDefault();

            // The packaging filter applies only when a packaging code was passed and the product's
            // group has classification 2 with both packaging-control flags set; otherwise every
            // packaging is listed.
            if (codEmbalagens > 0 && produtoGrupo != null && produtoGrupo.ProdutoRequerBloqueioEmbalagem)
            {
                queryLoteDetalhe = queryLoteDetalhe.Where(x => x.CodEmbalagens == codEmbalagens);
            }
            
            //Descarregando na lista
            var lstPorLoteDetalhe = produtoGrupo != null && produtoGrupo.Classificacao == 2
                ? queryLoteDetalhe.OrderBy(x => x.Lote).Distinct().ToList()
                : queryLoteDetalhe.OrderBy(x => x.Validade).Distinct().ToList();

            // One entry per distinct detail row, so a lot with several detail records can show up
            // more than once with different labels.
            var lstProdutosLotes = new List<ProdutosLotes>();

            foreach (var item in lstPorLoteDetalhe)
            {
                ProdutosLotes obj = new ProdutosLotes();
                // Adds up Saldo over all lot-grade rows for this lot; for example, balances of 10
                // and 5 give 15, and a lot with no such rows gives 0.
                var EstoqueDisponivel = lstPorLote.Where(x => x.LoteGrade == item.Lote).Sum(x => x.Saldo);
                string descricao = item.Lote;
                string quantidade = string.Empty;
                // Left empty when quantities are not requested, so the brackets below hold only
                // validity text.
                if (MostraQuantidade)
                    quantidade = "Qtd: " + item.EstoqueAtual.ToString() + " Disp: " + EstoqueDisponivel.ToString().Valor(2, 2);
                // Formatted with DateTime.ToString, so it follows the current culture.
                var validade = " Val.: " + item.Validade.ToString();
                var validadeTesteGerminacao = " Val.: " + item.ValidadeTesteGerminacao;
                var peneiras = " [" + item.ProdutosPeneiras + "]";
                var embalagens = " [" + item.Embalagens + "]";
                // MinValue means the detail row was missing or had no validity date.
                if (item.Validade == DateTime.MinValue)
                {
                    // Falls back to the germination-test validity, which is already text.
                    if (!string.IsNullOrEmpty(item.ValidadeTesteGerminacao))
                    {
                        descricao = descricao + " [" + quantidade + validadeTesteGerminacao + "]";
                    }
                    else
                    {
                        // validade always begins with " Val.: ", so this branch is taken and the
                        // bracket holds only the quantity text.
                        if (!string.IsNullOrEmpty(validade))
                        {
                            descricao = descricao + " [" + quantidade + "]";
                        }
                    }
                }
                else
                {
                    descricao = descricao + " [" + quantidade + validade + "]";
                }
                // Sieve and packaging are appended only when their lookups found a description.
                if (!string.IsNullOrEmpty(item.ProdutosPeneiras)) descricao += peneiras;
                if (!string.IsNullOrEmpty(item.Embalagens)) descricao += embalagens;

                // The stock-type label is skipped when either the requested filter or the row's
                // type is the main Estoque type. With no filter (0), every non-Estoque row gets a
                // label.
                if (TipoEstoque != (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque && item.TipoEstoque != (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque)
                {
                    // Maps the numeric type to the matching ConfGeral property; for example, type
                    // 3 reads TipoEstoque3.
                    string nomeColuna = "TipoEstoque" + item.TipoEstoque.ToString();
                    descricao += " [";
                    // A type outside 1–15 matches no case and leaves an empty " []".
                    switch (nomeColuna)
                    {
                        case "TipoEstoque1": descricao += db.ConfGeral.TipoEstoque1.ToString(); break;
                        case "TipoEstoque2": descricao += db.ConfGeral.TipoEstoque2.ToString(); break;
                        case "TipoEstoque3": descricao += db.ConfGeral.TipoEstoque3.ToString(); break;
                        case "TipoEstoque4": descricao += db.ConfGeral.TipoEstoque4.ToString(); break;
                        case "TipoEstoque5": descricao += db.ConfGeral.TipoEstoque5.ToString(); break;
                        case "TipoEstoque6": descricao += db.ConfGeral.TipoEstoque6.ToString(); break;
                        case "TipoEstoque7": descricao += db.ConfGeral.TipoEstoque7.ToString(); break;
                        case "TipoEstoque8": descricao += db.ConfGeral.TipoEstoque8.ToString(); break;
                        case "TipoEstoque9": descricao += db.ConfGeral.TipoEstoque9.ToString(); break;
                        case "TipoEstoque10": descricao += db.ConfGeral.TipoEstoque10.ToString(); break;
                        case "TipoEstoque11": descricao += db.ConfGeral.TipoEstoque11.ToString(); break;
                        case "TipoEstoque12": descricao += db.ConfGeral.TipoEstoque12.ToString(); break;
                        case "TipoEstoque13": descricao += db.ConfGeral.TipoEstoque13.ToString(); break;
                        case "TipoEstoque14": descricao += db.ConfGeral.TipoEstoque14.ToString(); break;
                        case "TipoEstoque15": descricao += db.ConfGeral.TipoEstoque15.ToString(); break;
                    }
                    descricao += "]";
                }

                // The lot code is kept apart from the label so the combo value stays the bare lot.
                obj.DescricaoLote = descricao;
                obj.Lote = item.Lote;
                lstProdutosLotes.Add(obj);
            }

            // Pairs the lot code with its label for the binding helper.
            var itensLote = lstProdutosLotes.Select(l => new PropCustom_object<string, string>(l.Lote, l.DescricaoLote));

            // Items are passed as plain objects, and the helper reads them through the Cod and
            // Descricao selectors; Branco is passed through unchanged.
            RadComboBoxHelper<TAB_Produtos>.MontaComboBox(comboBox, itensLote.ToList<object>(), x => x.Cod, y => y.Descricao, Branco);
        }

    }
}
