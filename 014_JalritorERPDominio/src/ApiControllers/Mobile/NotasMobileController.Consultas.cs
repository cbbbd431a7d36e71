/*
 * Builds deferred LINQ to Entities queries that give the mobile side its invoices and their
 * payments. CarregaNotas picks normal-status invoices of customer records inside a date window and
 * projects each with its items, signatures and stub or duplicate files. It then narrows the result
 * by the salesperson rule in the general configuration. CarregaPagamentos merges an invoice's
 * payment forms with its financial titles into one list. Both methods return IQueryable, so
 * nothing runs until the caller enumerates, and the context passed as db must still be open then.
 */
using Evvavex.Serialization;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System;
using System.Data.Entity.SqlServer;
using System.Linq;
using System.Linq.Expressions;
using System.Net.Http;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public partial class NotasMobileController : ApiController
    {
        /// <summary>
        /// The window is half-open, from dataInicio up to but not including dataFim. An invoice
        /// with a sync-control date is judged only by that date. For example, one issued inside the
        /// window whose control date falls after dataFim is left out.
        /// </summary>
        private IQueryable<Entidades.Nota> CarregaNotas(DataBaseEntities db, DateTime dataInicio, DateTime dataFim)
        {
            // Read before the query is composed. Its QueryFuncionarios is used by the Contains
            // filters below, so it becomes part of the same deferred query.
            var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);

            // The inner join drops invoices whose CodClientes matches no record. The Cliente flag
            // then keeps only records marked as customers.
            IQueryable<Entidades.Nota> lstNotas =
                (from n in db.TAB_Notas
                 join c in db.TAB_Clientes on n.CodClientes equals c.Cod
                 where n.Situacao == Entidades.Nota.SituacaoNormal
                   && c.Cliente == true
                   &&
                   (
                    ((n.DataEmissao >= dataInicio && n.DataEmissao < dataFim) && n.DataControleSincronizacao == null)
                    || (n.DataControleSincronizacao >= dataInicio && n.DataControleSincronizacao < dataFim)
                   )
                 select new Entidades.Nota
                 {
                     // A missing salesperson becomes 0, so the permission filter below tests such
                     // invoices as code 0. Under the enabled-list rule they are excluded unless 0
                     // is listed; under the other rule they are kept unless 0 is listed.
                     Cod = n.Cod,
                     CodCliente = c.Cod,
                     CodFuncionario = n.CodVendedor ?? 0,
                     Numero = n.NumeroNota,
                     DataEmissao = n.DataEmissao,
                     ValorTotal = n.ValorContabil ?? 0,
                     NFeID = n.NFeID,
                     NFeProtocoloEnvio = n.NFeProtocoloEnvio,
                     Itens = (from i in db.TAB_NotasItens
                              join prod in db.TAB_Produtos on i.CodProdutos equals prod.Cod
                              where i.CodNotas == n.Cod
                              select new NotaItem
                              {
                                  // Unit value is the line's net total divided by net quantity.
                                  // Qty 2, unit 10, freight 3, discount 1 gives (3 - 1 + 20) / 2 =
                                  // 11. For NFS invoices, withheld taxes are also subtracted. An
                                  // item of zero quantity keeps its unit price.
                                  Cod = i.Cod,
                                  CodNota = n.Cod,
                                  CodProduto = prod.Cod,
                                  Quantidade = i.QuantidadeLiquida,
                                  CodPedido = i.CodPedidos ?? 0,
                                  ValorUnitario = i.QuantidadeLiquida == 0 ? (i.ValorUnitario ?? 0) : ((i.ValorDespesas ?? 0) + (i.ValorFrete ?? 0) + (i.ValorSubstituicaoTributaria ?? 0) + (i.ValorFCPST ?? 0) + (i.ValorIPI ?? 0) + (i.ValorAcrescimo ?? 0) - (i.ValorDesconto ?? 0) + ((i.ValorUnitario ?? 0) * i.QuantidadeLiquida) - (
                                        n.Modelo.Equals("NFS") ? (
                                        (i.ValorRetISSQN ?? 0) +
                                        (i.ValorIRRF ?? 0) +
                                        (i.ValorCSLL ?? 0) +
                                        (i.ValorINSS ?? 0) +
                                        (i.ValorPisRetencao ?? 0) +
                                        (i.ValorCofinsRetencao ?? 0)
                                        )
                                        : 0
                                    )) / i.QuantidadeLiquida
                              }).ToList(),
                     CodNaturezaOperacao = n.CodNaturezaOperacao,
                     CodEmpresa = n.CodEmpresas,
                     Assinaturas = db.TAB_NotasAssinaturas.Where(ntAss => ntAss.CodNotas == n.Cod).Select(ntAss => new NotaAssinatura()
                     {
                         Cod = ntAss.Cod,
                         CodNota = ntAss.CodNotas,
                         Assinado = ntAss.Assinado,
                         Documento = ntAss.Documento,
                         CodUsuario = ntAss.CodUsuarios,
                         DataAssinatura = ntAss.DataAssinatura
                     }).ToList(),
                     Arquivos = db.TAB_NotasArquivos.Where(ntArq => ntArq.CodNotas == n.Cod && ntArq.Origem == OrigemArquivosNotas.CanhotosDuplicatas).Select(ntArq => new NotaArquivo()
                     {
                         Cod = ntArq.Cod,
                         CodNota = ntArq.CodNotas ?? 0,
                         Descricao = ntArq.Descricao,
                         NomeArquivo = ntArq.Arquivo,
                         CodUsuario = ntArq.CodUsuarios,
                         Data = ntArq.Data
                     }).ToList()
                 });

            // Filtering happens only when the configuration asks for the salespeople the user can
            // access and the permission is not "all". In every other case the query is returned
            // unfiltered.
            if (db.ConfGeral.TipoFiltroNotasVendedoresMobile == TipoFiltroVendedoresMobile.DeVendedoresQueUsuarioTemAcesso && permissaoFuncionarios.PermiteVisualizarRegistros != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
            {
                // Any permission other than "enabled" or "all" treats QueryFuncionarios as an
                // exclusion list.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    lstNotas = lstNotas.Where(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionario));
                else
                    lstNotas = lstNotas.Where(x => !permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionario));
            }

            // The query is still unexecuted, so callers can add filters that are translated into
            // the same SQL.
            return lstNotas;
        }

        /// <summary>
        /// The payments of the given invoices: their payment forms (cash, cheque, card, credit,
        /// return), and their titles as a bank slip (issued, with a nosso número) or as a term sale
        /// (no nosso número, no card). Forms of kind 4 (slip) and 5 (term) stand as titles, and titles
        /// of a card as the card's form, so neither is sent twice. A form without a date takes the
        /// invoice's issue date. Forms and titles are numbered apart, so a Cod may repeat between them.
        /// </summary>
        private IQueryable<NotaFormaPagamento> CarregaPagamentos(DataBaseEntities db, IQueryable<TAB_Notas> notas)
        {
            // The cast lets the key match the nullable CodNotas, and a form with a null CodNotas
            // never matches. Each DefaultIfEmpty makes a left join, so a form with no bank or card
            // brand still appears, with those fields null. Types not named in the mapping get a
            // null FormaPagamento.
            var formas =
                from n in notas
                join fp in db.TAB_NotasFormasPagamento on (int?)n.Cod equals fp.CodNotas
                from banco in db.TAB_Bancos.Where(b => b.Cod == fp.CodBancos).DefaultIfEmpty()
                from bandeira in db.TAB_BandeirasCartao.Where(b => b.Cod == fp.CodBandeirasCartao).DefaultIfEmpty()
                where fp.Tipo != (int)Jalritor.Util.FormaPagamento.Boleto && fp.Tipo != (int)Jalritor.Util.FormaPagamento.APrazo
                select new NotaFormaPagamento
                {
                    // StringConvert pads numbers to a fixed width, so Trim removes the leading
                    // spaces. The cast to double? is needed because it takes no integer overload.
                    // Boleto is set to null explicitly, and so is BandeiraCartao in the titles
                    // query, because Concat needs both projections to set the same members in the
                    // same order.
                    Cod = fp.Cod,
                    CodNota = n.Cod,
                    FormaPagamento = fp.Tipo == (int)Jalritor.Util.FormaPagamento.Dinheiro ? "Dinheiro"
                        : fp.Tipo == (int)Jalritor.Util.FormaPagamento.Cheque ? "Cheque"
                        : fp.Tipo == (int)Jalritor.Util.FormaPagamento.Cartao ? "Cartão"
                        : fp.Tipo == 6 ? "Crédito/Adiantamento"
                        : fp.Tipo == 7 ? "Devolução"
                        : null,
                    Boleto = null,
                    Data = fp.Data ?? n.DataEmissao,
                    NumeroBanco = SqlFunctions.StringConvert((double?)banco.NumeroBanco).Trim(),
                    Banco = banco.Descricao,
                    BandeiraCartao = bandeira.Descricao,
                    Valor = fp.Valor ?? 0
                };

            // Example: a title with Boleto 1 and NossoNumero "X" is a slip. With Boleto 0 and a
            // NossoNumero it matches neither test and is dropped. With Boleto 1, an empty
            // NossoNumero and no card brand it becomes "A Prazo". Any title with a card brand and
            // an empty NossoNumero is dropped.
            var titulos =
                from n in notas
                join tit in db.TAB_FinanceiroTitulos on (int?)n.Cod equals tit.CodNotas
                from banco in db.TAB_Bancos.Where(b => b.Cod == tit.CodBancos).DefaultIfEmpty()
                let boleto = (tit.Boleto ?? 0) > 0 && (tit.NossoNumero ?? "") != ""
                where boleto || ((tit.NossoNumero ?? "") == "" && (tit.CodBandeirasCartao ?? 0) == 0)
                select new NotaFormaPagamento
                {
                    // The due date stands in for the payment date, falling back to the issue date
                    // when there is none.
                    Cod = tit.Cod,
                    CodNota = n.Cod,
                    FormaPagamento = boleto ? "Boleto" : "A Prazo",
                    Boleto = boleto ? tit.LinhaDigitavel : null,
                    Data = tit.DataVencimento ?? n.DataEmissao,
                    NumeroBanco = SqlFunctions.StringConvert((double?)banco.NumeroBanco).Trim(),
                    Banco = banco.Descricao,
                    BandeiraCartao = null,
                    Valor = tit.Valor ?? 0
                };

            // Concat keeps duplicates rather than merging them. Rows with the same invoice and
            // date have no fixed order between them.
            return formas.Concat(titulos).OrderBy(p => p.CodNota).ThenBy(p => p.Data);
        }
    }
}
