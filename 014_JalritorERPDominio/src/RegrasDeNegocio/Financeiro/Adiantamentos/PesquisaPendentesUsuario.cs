/*
 * Reads the session user's pending advance payment-form rows and reshapes payment-form data.
 * RetornaFormasDePagamentoPendenteUsuario queries the rows for the current user and filters them
 * by payment type. It can also keep only cards of brands that use TEF, and optionally a single
 * NSU. MontaFormasPagamentoPendentesUsuario turns each DataTable row into an MV_FormasPagamento of
 * mostly string fields, tagged with the order or pre-sale code according to the origin. Both
 * methods read the user from _db.SessionUser.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Entidades;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Enumerados;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Entidades;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos
{
    public class PesquisaPendentesUsuario
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// The constructor takes no default, but passing null still works and creates a fresh
        /// context.
        /// </summary>
        public PesquisaPendentesUsuario(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <param name="TransacaoTEF">opcional: passar *TRUE* quando for pesquisa com TEF, outras transações o padrão é FALSE</param>
        /// <param name="NSUCartao">opcional: passar *string vazia* quando for pesquisa com TEF, e não utilizar *TRUE* em transações não TEF, assim, pesquisará apenas pela transação passada</param>
        public List<TAB_FinanceiroAdiantamentosFormasPagamento> RetornaFormasDePagamentoPendenteUsuario(FormaPagamento FormaPagamento, bool TransacaoTEF = false, string NSUCartao = "")
        {
            // Only rows recorded for this user are ever returned, whatever the other arguments
            // are.
            var codUsuarios = _db.SessionUser.Cod;
            int tipoPagameto = 0;

            // The enum is turned into the numeric id stored in the Tipo column, so enum and table
            // values must correspond.
            tipoPagameto = Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(FormaPagamento);

            IQueryable<TAB_FinanceiroAdiantamentosFormasPagamento> lista = _db.TAB_FinanceiroAdiantamentosFormasPagamento.Where(fp => fp.CodUsuarios == codUsuarios);

            if (TransacaoTEF)
            {
                // This is an inner join, so payment rows whose CodBandeirasCartao matches no brand
                // drop out, as do rows of brands with UtilizaTEF not true.
                lista = lista.Join(
                   _db.TAB_BandeirasCartao,
                  forma => forma.CodBandeirasCartao,
                   bandeira => bandeira.Cod,
                   (forma, bandeira) => new { forma, bandeira }
               ).Where(h => h.bandeira.UtilizaTEF == true).Select(h => h.forma);

                // A blank or whitespace NSU keeps every TEF row of the user; any other value keeps
                // only the exact match.
                if (!String.IsNullOrWhiteSpace(NSUCartao)) lista = lista.Where(x => x.NSUCartao == NSUCartao);
            }

            // The payment-type filter applies on both paths, and the database query runs only at
            // ToList.
            lista = lista.Where(x => x.Tipo == tipoPagameto);

            return lista.ToList();
        }
        /// <summary>
        /// Maps each row of dtFormas to an MV_FormasPagamento stamped with the session user's code.
        /// Every referenced column must exist in the table, because the DataRow indexer throws for
        /// an unknown column name.
        /// </summary>
        public List<MV_FormasPagamento> MontaFormasPagamentoPendentesUsuario(DataTable dtFormas, Enumerados.Origem origem)
        {

            List<MV_FormasPagamento> formasPagamento = new List<MV_FormasPagamento>(); // Entidade de FormasPagamento

            // Declared outside the loop, but each row overwrites the one matching its origin. For
            // origin Pedidos, a row with Cod "15" yields CodPedidosFormasPagamento 15 and
            // CodPreVendaFormasPagamento null; for any other origin, both stay null.
            int? CodPedido = null;
            int? CodPreVenda = null;

            foreach (DataRow dr in dtFormas.Rows)
            {
                if (origem == Enumerados.Origem.Pedidos) CodPedido = Evvavex.Util.ConversorHelper.Int(dr["Cod"].ToString());
                else if (origem == Enumerados.Origem.PreVendas) CodPreVenda = Evvavex.Util.ConversorHelper.Int(dr["Cod"].ToString());

                // Columns read with a direct ToString become an empty string when the value is
                // DBNull. Columns read through GetNullableString become the literal text "NULL"
                // instead, so consumers must tell the two apart.
                formasPagamento.Add(new MV_FormasPagamento
                {
                    CodUsuarios = _db.SessionUser.Cod.ToString(),
                    Tipo = Evvavex.Util.ConversorHelper.Int(dr["Tipo"]).ToString(),
                    Data = Evvavex.Util.ConversorHelper.Date(dr["DataVencimento"]).ToString(),
                    Valor = Evvavex.Util.ConversorHelper.Decimal(dr["Valor"]).ToString(),
                    TipoCheque = Evvavex.Util.ConversorHelper.Int(dr["TipoCheque"]),
                    ValorTotalParcelamento = Evvavex.Util.ConversorHelper.Decimal(dr["ValorTotalParcelamento"]),
                    CodBancos = dr["CodBancos"].ToString(),
                    ChequeBanco = dr["ChequeBanco"].ToString(),
                    ChequeNumero = dr["ChequeNumero"].ToString(),
                    ChequeTitular = dr["ChequeTitular"].ToString(),
                    ParcelaCartao = dr["ParcelaCartao"].ToString(),
                    TipoCartao = dr["TipoCartao"].ToString(),
                    TotalParcelasCartao = dr["TotalParcelasCartao"].ToString(),
                    BoletoTaxa = GetNullableString(dr, "BoletoTaxa"),
                    BoletoEmissor = GetNullableString(dr, "BoletoEmissor"),
                    BoletoProtesto = GetNullableString(dr, "BoletoProtesto"),
                    BoletoJuros = GetNullableString(dr, "BoletoJuros"),
                    BoletoMulta = GetNullableString(dr, "BoletoMulta"),
                    BoletoRegistro = GetNullableString(dr, "BoletoRegistro"),
                    BoletoCarteira = GetNullableString(dr, "BoletoCarteira"),
                    CreditoCodFinanceiroTitulos = GetNullableString(dr, "CreditoCodFinanceiroTitulos"),
                    CodBandeirasCartao = GetNullableString(dr, "CodBandeirasCartao"),
                    CodClientesAvalista = GetNullableString(dr, "CodClientesAvalista"),
                    Observacao = GetNullableString(dr, "Observacao"),
                    CodMeiosPagamentos = GetNullableString(dr, "CodMeiosPagamentos"),
                    CodCondicoesPagamentos = GetNullableString(dr, "CodCondicoesPagamentos"),
                    BoletoAbatimento = GetNullableString(dr, "BoletoAbatimento"),
                    IDTransacaoPix = GetNullableString(dr, "IDTransacaoPix"),
                    NSUCartao = GetNullableString(dr, "NSUCartao"),
                    IDTransacaoCartao = GetNullableString(dr, "IDTransacaoCartao"),
                    PixConfirmado = GetNullableString(dr, "PixConfirmado"),
                    PixCopiaCola = GetNullableString(dr, "PixCopiaCola"),
                    DataExpiracaoPix = GetNullableString(dr, "DataExpiracaoPix"),

                    CodPedidosFormasPagamento = CodPedido,
                    CodPreVendaFormasPagamento = CodPreVenda,
                    ObservacaoFinanceiraParcela = dr["ObservacaoFinanceiraParcela"].String()

                });
            }

            return formasPagamento;
        }

        /// <summary>
        /// Returns the text "NULL" for a database null and the value's own ToString otherwise. A
        /// row with DBNull in BoletoTaxa gives "NULL", while a value "ABC" comes back as "ABC".
        /// </summary>
        private string GetNullableString(DataRow row, string columnName)
        {
            return Convert.IsDBNull(row[columnName]) ? "NULL" : row[columnName].ToString();
        }
    }
}
