/*
 * Applies promotion rules to the current user's note items that are not yet tied to a note. It
 * hands them, with the rules for their products and company, to an Evvavex RegrasPromocoes
 * instance that asks back through two events, writes each returned promotion code and discount
 * onto the items, and reports items lacking balance as a business exception. RemoveRegrasPromocoes
 * strips the promotion from one item, flags it so later runs skip it, saves, and then re-applies
 * the rules to the remaining items. Every step reads and saves through the one DataBaseEntities
 * context given to the constructor.
 */
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using Evvavex.RegrasPromocoes.Util;
using static Evvavex.RegrasPromocoes.Util.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes
{
    public class RegrasPromocoesNota
    {
        DataBaseEntities _db;
        public RegrasPromocoesNota(DataBaseEntities db)
        {
            _db = db;
        }

        public void AplicarRegras(int codEmpresas, DateTime dataVencimentoPrazoMaximo, ValidarQuantidadeItens validarQuantidadeItens)
        {
            try
            {
                Evvavex.RegrasPromocoes.RegrasPromocoes regrasPromocoes = new Evvavex.RegrasPromocoes.RegrasPromocoes();

                // Both handlers are attached before RetornaRegrasPromocoes runs, so the engine can
                // ask for quantities sold and product groups while it evaluates; each answer is
                // read from the shared context.
                regrasPromocoes.BuscaQuantidadeVendida += BuscaQuantidadeVendida;
                regrasPromocoes.BuscaProdutosGrupos += BuscaProdutosGrupos;

                List<Itens> itens = RetornaProdutosNota();
                List<int> codProdutos = itens.Select(x => x.CodProdutos).ToList();
                List<Regras> regras = new RegrasPromocoesHelpers(_db).RetornaRegras(codProdutos, codEmpresas);


                List<RegrasRetorno> regrasRetorno = regrasPromocoes.RetornaRegrasPromocoes(itens, regras, dataVencimentoPrazoMaximo, validarQuantidadeItens);

                GravaRegrasPromocoes(regrasRetorno);

                // The results were already saved just above, so promotions are recorded even when
                // this method then throws for items without balance.
                List<string> mensagens = regrasRetorno.Where(x => x.MensagemItemSemSaldo != "").Select(x => x.MensagemItemSemSaldo).ToList();

                if(mensagens.Count() > 0)
                {
                    // The messages are joined with HTML line breaks and a bold notice is appended,
                    // so the text is meant to be shown as HTML.
                    string mensagem = string.Join("</br>", mensagens);

                    mensagem += "<br><br><strong>Promoção não aplicada, altere a quantidade caso desejar aplicar a promoção.</strong>";
                    throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(mensagem);
                }

            }
            catch (Exception ex)
            {
                // Every exception, including the RegraDeNegocioException thrown just above, is
                // wrapped in a new RegraDeNegocioException with the same message, so callers catch
                // a single type.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        private void BuscaQuantidadeVendida(object sender, BuscaQuantidadeVendidaEventArgs e)
        {
            // Sold quantity is asked for by rule code only, with the three filter lists left
            // empty.
            e.QuantidadeVendida = new RegrasPromocoesHelpers(_db).RetornaQuantidadeItensVendidos(e.CodRegrasPromocoes, new List<int>(), new List<int>(), new List<int>());
        }

        private void BuscaProdutosGrupos(object sender, BuscaProdutosGruposEventArgs e)
        {
            e.ProdutosGrupos = new RegrasPromocoesHelpers(_db).RetornaGruposProdutos();
        }



        private List<Itens> RetornaProdutosNota()
        {
            // A null CodNotas with the session user's code selects the user's pending items. A
            // null NaoValidarRegraPromocao counts as false, the inner join drops items whose
            // product is missing, and nullable codes become 0.
            var itens = (from it in _db.TAB_NotasItens
                         join prod in _db.TAB_Produtos on it.CodProdutos equals prod.Cod
                         where it.CodNotas == null && it.CodUsuarios == _db.SessionUser.Cod && (it.NaoValidarRegraPromocao ?? false) == false
                         select new
                         {
                             it,
                             prod
                         }
                           ).Select(x => new Itens
                           {
                               ChaveRegistro = x.it.Cod,
                               CodProdutos = x.it.CodProdutos ?? 0,
                               CodProdutosGrupos = x.prod.CodProdutosGrupos ?? 0,
                               DescricaoProduto = x.prod.Descricao,
                               Quantidade = x.it.QuantidadeLiquida,
                               CodRegrasPromocoes = x.it.CodRegrasPromocoes,
                               CodRegrasPromocoesItemSemSaldo = x.it.CodRegrasPromocoesItemSemSaldo ?? 0,
                               CodProdutosMarcas = x.prod.CodProdutosMarcas ?? 0,
                               CodProdutosPrecosTipos = x.it.CodProdutosPrecosTipos ?? 0
                           }).ToList();

            return itens;
        }

        private void GravaRegrasPromocoes(List<RegrasRetorno> regrasRetorno)
        {
            if (regrasRetorno.Count == 0) return;

            foreach (var item in regrasRetorno)
            {
                // Only entities already tracked in Local are searched. An untracked item gets a
                // new stub that carries just its key and the promotion fields.
                TAB_NotasItens it = _db.TAB_NotasItens.Local.Where(it => it.Cod == item.ChaveRegistro).FirstOrDefault();
                if (it == null)
                    it = new TAB_NotasItens();

                it.Cod = item.ChaveRegistro;
                it.CodRegrasPromocoes = item.CodRegrasPromocoes;

                // A percentage wins over a unit value, e.g. 10% with 2.00 stores 10% and clears
                // the unit value to 0; when both are 0, both are cleared.
                if (item.PercentualDescontoRegraPromocao > 0)
                {
                    it.PercentualDescontoRegraPromocao = item.PercentualDescontoRegraPromocao;
                    it.ValorDescontoUnitarioRegraPromocao = 0;
                }
                else if (item.ValorDescontoUnitarioRegraPromocao > 0)
                {
                    it.ValorDescontoUnitarioRegraPromocao = item.ValorDescontoUnitarioRegraPromocao;
                    it.PercentualDescontoRegraPromocao = 0;
                }
                else if(item.PercentualDescontoRegraPromocao == 0 && item.ValorDescontoUnitarioRegraPromocao == 0)
                {
                    it.PercentualDescontoRegraPromocao = 0;
                    it.ValorDescontoUnitarioRegraPromocao = 0;
                }

                // Marking the entry Unchanged and then flagging single properties produces an
                // update of only those columns, so the stub's unset fields are not written.
                _db.Entry(it).State = EntityState.Unchanged;
                _db.Entry(it).Property(x => x.CodRegrasPromocoes).IsModified = true;
                _db.Entry(it).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
                _db.Entry(it).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;

                // When this configuration is 1, the general discount is cleared on every returned
                // item, including ones whose promotion discounts are both 0.
                if(_db.ConfGeral.NaoConcederDescontoGeralItensPromocao == 1)
                {
                    it.PercentualDesconto = 0;
                    it.ValorDescontoUnitario = 0;
                    _db.Entry(it).Property(x => x.PercentualDesconto).IsModified = true;
                    _db.Entry(it).Property(x => x.ValorDescontoUnitario).IsModified = true;
                }
                
            }

            _db.SaveChanges();
        }

        public void RemoveRegrasPromocoes(int codNotasItens, int codEmpresas, int codOS, DateTime dataVencimentoMaximo)
        {
            // The join with TAB_RegrasPromocoes means an item whose CodRegrasPromocoes does not
            // match an existing rule is not found and leads to the exception below.
            TAB_NotasItens item = (from it in _db.TAB_NotasItens
                              join reg in _db.TAB_RegrasPromocoes on it.CodRegrasPromocoes equals reg.Cod
                              where it.Cod == codNotasItens
                              select it).FirstOrDefault();


            if (item == null) throw new RegraDeNegocioException("Não foi possível localizar o item da nota.");

            item.CodRegrasPromocoes = null;
            item.PercentualDescontoRegraPromocao = null;
            item.ValorDescontoUnitarioRegraPromocao = null;
            // This flag removes the item from RetornaProdutosNota, so the re-run below does not
            // give it the promotion again.
            item.NaoValidarRegraPromocao = true;

            _db.Entry(item).State = EntityState.Modified;
            _db.Entry(item).Property(x => x.CodRegrasPromocoes).IsModified = true;
            _db.Entry(item).Property(x => x.PercentualDescontoRegraPromocao).IsModified = true;
            _db.Entry(item).Property(x => x.ValorDescontoUnitarioRegraPromocao).IsModified = true;
            _db.Entry(item).Property(x => x.NaoValidarRegraPromocao).IsModified = true;

            _db.SaveChanges();

            // The remaining items are evaluated again with quantity validation on, since dropping
            // this item may change which promotions the others qualify for.
            AplicarRegras(codEmpresas, dataVencimentoMaximo, ValidarQuantidadeItens.Sim);
        }
    }
}
