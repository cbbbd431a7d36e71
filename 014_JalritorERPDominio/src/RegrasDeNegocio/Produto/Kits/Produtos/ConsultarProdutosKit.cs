/*
 * Answers questions about kit products: whether given products are kits, what price a component
 * has inside a kit for a price type, and how a discount is split across kit components. Kit
 * detection depends on an active plan module, and the price lookup checks it first. So the lookup
 * returns zero when the module is off or the parent is not a kit. The discount split writes into
 * the passed items in place.
 */
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos
{
    public class ConsultarProdutosKit
    {
        DataBaseEntities _db;


        /// <summary>
        /// Construtor da classe
        /// </summary>
        public ConsultarProdutosKit(DataBaseEntities db = null)
        {
            // Using a supplied context lets these queries share it with the caller; otherwise the
            // class creates its own.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        /// <summary>
        /// Valida se o produto é kit
        /// </summary>
        public bool ValidaProdutoKit(int codProdutosPai)
        {
            return ValidaProdutoKit(new List<int>() { codProdutosPai });
        }

        /// <summary>
        /// Valida se o produto é kit
        /// </summary>
        public bool ValidaProdutoKit(List<int> codProdutosPai)
        {
            // When the plan module is inactive, no product counts as a kit, whatever its flag
            // says.
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.PDV_ContaDigitalPOS))
                return false;
            else
                return _db.TAB_Produtos.Where(p => codProdutosPai.Contains(p.Cod) && p.KitProdutos == true)
                              .Select(p => p.Cod).Any();
        }

        public decimal RetornaProdutosKitPreco(int codProdutosPai, int codProdutosPrecosTipos, int codProdutos)
        {
            if (ValidaProdutoKit(codProdutosPai))
            {
                // The left join keeps kit rows that have no price of the requested type and turns
                // that missing price into 0. If no kit row matches at all, FirstOrDefault gives
                // null, which the line below maps to 0.
                var precos = (decimal?)(from k in _db.TAB_ProdutosKit
                              from kp in _db.TAB_ProdutosKitPrecos
                                                    .Where(x => x.CodProdutosKit == k.Cod && x.CodProdutosPrecosTipos == codProdutosPrecosTipos)
                                                    .DefaultIfEmpty()
                              where
                                  k.CodProdutosPai == codProdutosPai
                                  && k.CodProdutos == codProdutos
                              select (decimal?)kp.Preco ?? 0.0000m).FirstOrDefault();

                return precos != null ? precos.GetValueOrDefault() : 0.0000m;
            }
            else
            {
                return 0.0000m;
            }


        }

        public void RatearDescontoProdutosKit(List<MV_ProdutosKits> produtosKits, decimal desconto)
        {
            // A zero or negative discount leaves any existing Desconto values untouched.
            if (desconto <= 0) return;
            decimal valorTotal = produtosKits.Sum(x => x.Preco * x.Quantidade);
            decimal totalRateado = 0;

            for (int i = 0; i < produtosKits.Count; i++)
            {
                // The last item takes the remainder, so the rounded shares add up exactly to the
                // discount. For example, a discount of 10 over three items worth 1 each gives
                // 3.33, 3.33 and then 3.34.
                if (i == produtosKits.Count - 1)
                {
                    produtosKits[i].Desconto = desconto - totalRateado;
                    break;
                }
                else
                {
                    // Each share is proportional to the item's Preco × Quantidade against the
                    // total, rounded to 2 decimals.
                    produtosKits[i].Desconto = (desconto / valorTotal * (produtosKits[i].Preco * produtosKits[i].Quantidade)).Round(2);
                    totalRateado += produtosKits[i].Desconto;

                }
            }
        }
    }
}
