/*
 * Maps the card-payment rows of three separate tables (invoice, advance and receipt payments) onto
 * the single TransacaoFormasPagamento shape that the terminal operations take. Each list overload
 * filters its rows and then projects every remaining row through the single-row overload for the
 * same table, so the three pairs differ only in their source type. The single-row mappings copy
 * the terminal's identifiers for the transaction, its date and time, and the amount.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF
{
    /// <summary>
    /// Turns the card payments of invoices, advances and receipts into the terminal's payment
    /// lines. A list keeps only the payments made on the terminal (TransacaoTEF), the ones the
    /// terminal has to confirm or cancel.
    /// </summary>
    public static class TEFHelper
    {
        public static List<TransacaoFormasPagamento> ToFormasPagamentosTEF(this IEnumerable<TAB_NotasFormasPagamento> formasPagamento)
        {
            // A null TransacaoTEF fails the == true test, so rows with the flag unset are dropped
            // just like false ones. An input with no matching rows gives an empty list, not null.
            return formasPagamento.Where(f => f.TransacaoTEF == true).Select(ToFormaPagamentoTEF).ToList();
        }

        public static List<TransacaoFormasPagamento> ToFormasPagamentosTEF(this IEnumerable<TAB_FinanceiroAdiantamentosFormasPagamento> formasPagamento)
        {
            return formasPagamento.Where(f => f.TransacaoTEF == true).Select(ToFormaPagamentoTEF).ToList();
        }

        public static List<TransacaoFormasPagamento> ToFormasPagamentosTEF(this IEnumerable<TAB_FinanceiroRecibosPagamentosCartao> formasPagamento)
        {
            return formasPagamento.Where(f => f.TransacaoTEF == true).Select(ToFormaPagamentoTEF).ToList();
        }

        /// <summary>
        /// Null flags become false, so a mapped line never carries null for TransacaoTEF or
        /// TEFConfirmado. A null Tipo becomes 0 here, while the other two overloads copy Tipo as it
        /// is. The date goes through ?.ToString(), so a missing date stays null rather than turning
        /// into an empty string.
        /// </summary>
        public static TransacaoFormasPagamento ToFormaPagamentoTEF(this TAB_NotasFormasPagamento f)
        {
            return new TransacaoFormasPagamento
            {
                CodFormaPagamento = f.Cod,
                TransacaoTEF = f.TransacaoTEF ?? false,
                TEFConfirmado = f.TEFConfirmado ?? false,
                CodigoFinalizacaoTransacaoCartao = f.CodigoFinalizacaoTransacaoCartao,
                TEFRedeAdquirente = f.TEFRedeAdquirente,
                Tipo = f.Tipo ?? 0,
                NSUCartao = f.NSUCartao,
                IDTransacaoCartao = f.IDTransacaoCartao,
                TEFDataTransacao = f.TEFDataTransacao?.ToString(),
                TEFHoraTransacao = f.TEFHoraTransacao,
                Valor = f.Valor
            };
        }

        /// <summary>
        /// Same fields as the invoice mapping. CodFormaPagamento holds this advance row's Cod, so
        /// the line refers back to TAB_FinanceiroAdiantamentosFormasPagamento rather than to an
        /// invoice payment.
        /// </summary>
        public static TransacaoFormasPagamento ToFormaPagamentoTEF(this TAB_FinanceiroAdiantamentosFormasPagamento f)
        {
            return new TransacaoFormasPagamento
            {
                CodFormaPagamento = f.Cod,
                TransacaoTEF = f.TransacaoTEF ?? false,
                TEFConfirmado = f.TEFConfirmado ?? false,
                CodigoFinalizacaoTransacaoCartao = f.CodigoFinalizacaoTransacaoCartao,
                TEFRedeAdquirente = f.TEFRedeAdquirente,
                Tipo = f.Tipo,
                NSUCartao = f.NSUCartao,
                IDTransacaoCartao = f.IDTransacaoCartao,
                TEFDataTransacao = f.TEFDataTransacao?.ToString(),
                TEFHoraTransacao = f.TEFHoraTransacao,
                Valor = f.Valor
            };
        }

        /// <summary>
        /// Same fields again. Here CodFormaPagamento is the Cod of a
        /// TAB_FinanceiroRecibosPagamentosCartao row, so codes from the three sources can coincide
        /// and do not identify the table on their own.
        /// </summary>
        public static TransacaoFormasPagamento ToFormaPagamentoTEF(this TAB_FinanceiroRecibosPagamentosCartao f)
        {
            return new TransacaoFormasPagamento
            {
                CodFormaPagamento = f.Cod,
                TransacaoTEF = f.TransacaoTEF ?? false,
                TEFConfirmado = f.TEFConfirmado ?? false,
                CodigoFinalizacaoTransacaoCartao = f.CodigoFinalizacaoTransacaoCartao,
                TEFRedeAdquirente = f.TEFRedeAdquirente,
                Tipo = f.Tipo,
                NSUCartao = f.NSUCartao,
                IDTransacaoCartao = f.IDTransacaoCartao,
                TEFDataTransacao = f.TEFDataTransacao?.ToString(),
                TEFHoraTransacao = f.TEFHoraTransacao,
                Valor = f.Valor
            };
        }
    }
}
