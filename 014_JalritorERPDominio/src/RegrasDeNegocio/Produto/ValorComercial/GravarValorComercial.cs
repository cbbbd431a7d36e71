/*
 * Keeps each product's commercial value and moving average per company, and logs every change as a
 * movement row. Both public Gravar overloads check their input and compute the values. Each then
 * calls Pesquisar to load or create the record, and the private Gravar to set, validate and attach
 * it and log the movement. One overload applies a manual adjustment. The other processes note
 * items: it weights in an entry, or restores previous values on cancellation, and writes new
 * values back onto the note lines. Everything stays pending on the shared context until
 * SaveChanges.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial
{
    public class GravarValorComercial
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Sharing the caller's context lets these changes commit together with theirs. The helpers
        /// and PesquisarValorComercial all use this same context.
        /// </summary>
        public GravarValorComercial(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        #region Métodos Sobrecarregados

        /// <summary>
        /// Manual adjustment that needs company, product and reason. The given values replace the
        /// stored ones, with zero quantity, note and note number, and true passed on to Validar as
        /// the last flag.
        /// </summary>
        public TAB_ProdutosValorComercial Gravar(Entidades.ValorComercial valorComercial, bool persisteEntidade)
        {
            try
            {                
                if (valorComercial.CodEmpresas <= 0)
                    throw new RegraDeNegocioException(
                        "Empresa não foi informada para gravar o valor comercial.");

                if (valorComercial.CodProdutos <= 0)
                    throw new RegraDeNegocioException(
                        "Produto não foi informado para gravar o valor comercial.");

                // The error carries an AttributeValidation naming the movement entity's
                // MotivoAcerto property.
                if (string.IsNullOrWhiteSpace(valorComercial.MotivoAcerto))
                    throw new RegraDeNegocioException(
                        "Motivo do acerto do valor comercial não informado.",
                        new AttributeValidation(
                                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosValorComercialMovimentacao>
                                (x => x.MotivoAcerto)));

                TipoDeValidacao tipoDeValidacao;
                // Pesquisar also sets tipoDeValidacao, which decides whether the record is
                // inserted or updated.
                TAB_ProdutosValorComercial ProdutosValorComercial = Pesquisar(
                                                                valorComercial.CodEmpresas,
                                                                valorComercial.CodProdutos,
                                                                out tipoDeValidacao);

                Gravar(
                    ref ProdutosValorComercial,
                    ref tipoDeValidacao,
                    valorComercial.CodEmpresas,
                    valorComercial.CodProdutos,
                    valorComercial.Valor,
                    valorComercial.ValorMedio,
                    0,
                    valorComercial.DataHistoricoMovimento,
                    0,
                    0,
                    valorComercial.MotivoAcerto,
                    false,
                    true);

                // With persisteEntidade false, the record and its movement row remain pending on
                // the context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return ProdutosValorComercial;
            }
            catch (RegraDeNegocioException e)
            {
                // Business rule errors keep their message and gain the original as inner
                // exception.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Processes note items as entries, or undoes them when cancelamento is true. Every item
        /// must have a company and a product, and this is checked before any change is made.
        /// </summary>
        public void Gravar(List<NotaItem> notaItens, bool cancelamento, bool persisteEntidade)
        {
            try
            {
                if (notaItens.Any(x => x.CodEmpresas <= 0))
                    throw new RegraDeNegocioException(
                        "Empresa não foi informada para gravar o valor comercial.");

                if (notaItens.Any(x => x.CodProdutos <= 0))
                    throw new RegraDeNegocioException(
                        "Produto não foi informado para gravar o valor comercial.");

                // Lines that share note, product, company, date and number merge into one entry.
                // Quantities add up, and both unit values become quantity-weighted averages: 10
                // units at 5.00 and 30 at 7.00 give 40 units at 6.50. The stock before is taken
                // from the group's first line. A group's quantities must not sum to zero, since
                // that sum is the divisor.
                List<NotaItem> notaItensAgrupada = notaItens
                                        .GroupBy(it =>
                                                new
                                                {
                                                    it.CodEmpresas,
                                                    it.CodProdutos,
                                                    it.CodNotas,
                                                    it.DataEmissao,
                                                    it.NumeroNota
                                                })
                    .Select(g => new NotaItem
                    {
                        CodEmpresas = g.Key.CodEmpresas,
                        CodProdutos = g.Key.CodProdutos,
                        CodNotas = g.Key.CodNotas,
                        DataEmissao = g.Key.DataEmissao,
                        NumeroNota = g.Key.NumeroNota,
                        EstoqueAnterior = g.First().EstoqueAnterior,
                        QuantidadeEntrada = g.Sum(x => x.QuantidadeEntrada),
                        ValorComercial = g.Sum(x => x.ValorComercial * x.QuantidadeEntrada) / g.Sum(x => x.QuantidadeEntrada),
                        OutrosValoresComerciais = g.Sum(x => x.OutrosValoresComerciais * x.QuantidadeEntrada) / g.Sum(x => x.QuantidadeEntrada)
                    }).ToList();

                foreach (NotaItem item in notaItensAgrupada)
                {
                    TipoDeValidacao tipoDeValidacao;
                    // Loaded once per group; a product with no record starts from a new entity
                    // marked for insertion.
                    TAB_ProdutosValorComercial ProdutosValorComercial = Pesquisar(
                                                    item.CodEmpresas,
                                                    item.CodProdutos,
                                                    out tipoDeValidacao);

                    Decimal valorComercial, valorMedioComercial;
                    if (!cancelamento)
                    {
                        // The entry's unit value is the commercial value plus the other commercial
                        // values.
                        valorComercial = item.ValorComercial + item.OutrosValoresComerciais;

                        // With no stock before, or no stored average, the entry value becomes the
                        // average outright.
                        if (item.EstoqueAnterior <= 0 || ProdutosValorComercial.ValorMedioComercial <= 0)
                            valorMedioComercial = valorComercial;
                        else
                        {
                            // Moving average over the earlier stock and the entry, rounded to 4
                            // places: 60 units at 5.00 plus 40 entering at 6.50 gives (300 + 260)
                            // / 100 = 5.60.
                            valorMedioComercial = (item.EstoqueAnterior * ProdutosValorComercial.ValorMedioComercial + valorComercial * item.QuantidadeEntrada) / item.EstoqueAtual;
                            valorMedioComercial = ConversorHelper.Round(valorMedioComercial, 4);
                        }

                    }
                    else
                    {
                        // Cancellation restores the values the record holds as previous, with
                        // nothing recomputed from the items.
                        valorComercial = ProdutosValorComercial.ValorComercialAnterior;
                        valorMedioComercial = ProdutosValorComercial.ValorMedioComercialAnterior;
                    }

                    // Quantity, date and note identifiers go to the movement row with no reason
                    // text, and false is passed on to Validar.
                    Gravar(
                        ref ProdutosValorComercial,
                        ref tipoDeValidacao,
                        item.CodEmpresas,
                        item.CodProdutos,
                        valorComercial,
                        valorMedioComercial,
                        item.QuantidadeEntrada,
                        item.DataEmissao,
                        item.CodNotas,
                        item.NumeroNota,
                        string.Empty,
                        cancelamento,
                        false);
                    if (!cancelamento)
                    {
                        // Only entries write back. This picks the original ungrouped lines of this
                        // note, company and product, so each of those lines gets the new values.
                        List<NotaItem> notasItem = notaItens
                           .Where(x => x.CodNotas == item.CodNotas && x.CodEmpresas == item.CodEmpresas &&
                                 x.CodProdutos == item.CodProdutos).ToList();

                        foreach (NotaItem it in notasItem)
                        {
                            // A stub with only its key set; no note line is loaded from the
                            // database.
                            TAB_NotasItens notaItemUpDate = new TAB_NotasItens();

                            if (it.CodNotasItensTransferencia > 0)//Atualiza o item pois pode ter sido duplicado na transferencia
                                notaItemUpDate.Cod = it.CodNotasItensTransferencia;
                            else
                                notaItemUpDate.Cod = it.CodNotasItens;

                            // Both values come from the record just updated, so each line gets the
                            // value and average after the entry.
                            notaItemUpDate.ValorComercial = ProdutosValorComercial.ValorComercial;
                            notaItemUpDate.ValorMedioComercial = ProdutosValorComercial.ValorMedioComercial;

                            // Attaching as Unchanged and flagging only these two properties makes
                            // SaveChanges update just these columns of the existing line.
                            _db.Entry(notaItemUpDate).State = System.Data.Entity.EntityState.Unchanged;
                            _db.Entry(notaItemUpDate).Property(x => x.ValorComercial).IsModified = true;
                            _db.Entry(notaItemUpDate).Property(x => x.ValorMedioComercial).IsModified = true;
                        }
                    }
                }

                // One SaveChanges covers every group's record, movement row and note line update.
                if (persisteEntidade)
                    _db.SaveChanges();

            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
        #endregion

        #region Métodos Privados
        /// <summary>
        /// Returns the stored record with Gravacao, or a new empty entity with Insercao when none
        /// exists. The caller passes that choice on to the private Gravar.
        /// </summary>
        private TAB_ProdutosValorComercial Pesquisar(int codEmpresas, int codProdutos, out TipoDeValidacao tipoDeValidacao)
        {
            tipoDeValidacao = TipoDeValidacao.Gravacao;
            TAB_ProdutosValorComercial ProdutosValorComercial = new PesquisarValorComercial(_db).Pesquisar(codEmpresas, codProdutos);

            if (ProdutosValorComercial == null)
            {
                ProdutosValorComercial = new TAB_ProdutosValorComercial();
                tipoDeValidacao = TipoDeValidacao.Insercao;
            }

            return ProdutosValorComercial;
        }

        /// <summary>
        /// Copies keys and values onto the record and validates it with the given kind and flag. A
        /// new record is then added and an existing one has the whole entity marked modified, and
        /// the movement is logged.
        /// </summary>
        private void Gravar(ref TAB_ProdutosValorComercial tabProdutosValorComercial, ref TipoDeValidacao tipoDeValidacao,
            int codEmpresas, int codProdutos, decimal valorComercial, decimal valorMedioComercial,
            decimal quantidadeNota, DateTime data, int codNotas, long numeroNota, string motivoAcerto,
            bool cancelamento, bool gravarAutidoria)
        {
            tabProdutosValorComercial.CodEmpresas = codEmpresas;
            tabProdutosValorComercial.CodProdutos = codProdutos;
            tabProdutosValorComercial.ValorComercial = valorComercial;
            tabProdutosValorComercial.ValorMedioComercial = valorMedioComercial;

            // Runs after the new values are set, so Validar sees them. A rejection throws before
            // the record is attached or any movement is logged.
            tabProdutosValorComercial.Validar(tipoDeValidacao, _db, gravarAutidoria);

            if (tipoDeValidacao == TipoDeValidacao.Insercao)
                _db.TAB_ProdutosValorComercial.Add(tabProdutosValorComercial);
            else
                _db.Entry(tabProdutosValorComercial).State = System.Data.Entity.EntityState.Modified;

            GravarHistoricoMovimentacao(
                tabProdutosValorComercial,
                quantidadeNota,
                codNotas,
                numeroNota,
                data,
                motivoAcerto,
                cancelamento);
        }

        /// <summary>
        /// Adds one history row holding the record's previous and current values, the session user
        /// of the context, the quantity, date and reason.
        /// </summary>
        private void GravarHistoricoMovimentacao(TAB_ProdutosValorComercial produtoValorComercial, decimal quantidadeNota,
            int codNotas, long numeroNota, DateTime data, string motivoAcerto, bool cancelamento)
        {
            TAB_ProdutosValorComercialMovimentacao Movimentacao = new TAB_ProdutosValorComercialMovimentacao();
            Movimentacao.CodEmpresas = produtoValorComercial.CodEmpresas;
            Movimentacao.CodProdutos = produtoValorComercial.CodProdutos;
            Movimentacao.CodUsuarios = _db.SessionUser.Cod;

            Movimentacao.QuantidadeNota = quantidadeNota;
            // The previous values are read from the record as it stands now; this class never sets
            // them.
            Movimentacao.ValorComercialAnterior = produtoValorComercial.ValorComercialAnterior;
            Movimentacao.ValorMedioComercialAnterior = produtoValorComercial.ValorMedioComercialAnterior;
            Movimentacao.ValorComercial = produtoValorComercial.ValorComercial;
            Movimentacao.ValorMedioComercial = produtoValorComercial.ValorMedioComercial;
            Movimentacao.Data = data;
            Movimentacao.MotivoAcerto = motivoAcerto;

            // On cancellation the note key is left unset, while the note number is still recorded.
            if(!cancelamento)
                Movimentacao.CodNotas = codNotas;
            Movimentacao.NumeroNota = numeroNota;

            Movimentacao.Validar(TipoDeValidacao.Insercao, _db);
            _db.TAB_ProdutosValorComercialMovimentacao.Add(Movimentacao);
        }
        #endregion
    }
}
