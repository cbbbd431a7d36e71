// The bank fee panel of the collection returns (CarregarDadosTarifas).
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.Linq;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Entidades;

    public partial class ConsultarTitulos
    {
        /// <summary>
        /// The fee entries of the imported returns that pass the panel's filters (for a routine:
        /// the fees of the returns it imported). Each is matched to its receivable by the bank's
        /// nosso número rule, as the boleto panel does; only a fee above zero whose receivable is
        /// found may be posted (PermiteLancar).
        /// </summary>
        public List<MV_Titulos> CarregarDadosTarifas()
        {
            // The inner join drops any return whose bank has no TAB_Bancos row. DataFiltro takes
            // the fee date, else the occurrence date, else the credit date, else the payment date.
            // For example, a return with no fee date but an occurrence date gets that occurrence
            // date.
            var query = from r in _db.TAB_FinanceiroTitulosCobrancasRetornos
                        join banc in _db.TAB_Bancos on r.CodBancos equals banc.Cod
                        select new MV_Titulos
                        {
                            CodFinanceiroTitulosCobrancasRetornos = r.Cod,
                            Baixa = r.Baixa,
                            Tarifa = r.Tarifa,
                            CodBancos = r.CodBancos,
                            BancoSistema = banc.Cod + " - " + banc.Descricao,
                            NumeroBanco = banc.NumeroBanco ?? 0,
                            Cliente = r.Cliente,
                            NomeArquivo = r.NomeArquivo ?? "",
                            DataImportacao = r.DataImportacao,
                            DataTarifa = r.DataTarifa,
                            IDTransacaoPix = r.IDTransacaoPix,
                            NossoNumero = r.NossoNumero,
                            Numero = r.Numero,
                            ValorTarifa = r.ValorTarifa,
                            IDGuid = r.IDGuid.ToString(),
                            DataFiltro = r.DataTarifa ?? r.DataOcorrencia ?? r.DataCredito ?? r.DataPagamento
                        };

            // The query is run to a list first, so the per-fee commands below do not run while its
            // results are still being read.
            List<MV_Titulos> tarifas = AplicarFiltrosConsulta(query).ToList();
            // Retornos builds the bank-specific nosso número or Pix condition from the same
            // filters and context.
            Retornos retornos = new Retornos(_filtros, _db);

            foreach (MV_Titulos tarifa in tarifas)
            {
                DataTable titulo = new DataTable();
                using (var comando = new SqlCommand())
                {
                    // Reuses the context's connection. It is opened here only if it was closed,
                    // and closed afterwards only in that case, so a connection the context already
                    // had open stays open.
                    comando.Connection = (SqlConnection)_db.Database.Connection;
                    // Top 1 has no ORDER BY, so when several receivables match, the database
                    // decides which one is taken. Only the bank is passed as a parameter; the rest
                    // of the condition comes from AplicarFiltroTitulos.
                    comando.CommandText = " Select Top 1 tit.Cod, tit.CodClientes, tit.Numero From TAB_FinanceiroTitulos tit Where tit.CodBancos = @codBancos And " +
                                          retornos.AplicarFiltroTitulos(tarifa.NossoNumero, tarifa.IDTransacaoPix, "tit", tarifa.NumeroBanco) + " ";
                    comando.Parameters.AddWithValue("@codBancos", tarifa.CodBancos);
                    bool abriu = comando.Connection.State != ConnectionState.Open;
                    if (abriu)
                        comando.Connection.Open();
                    try
                    {
                        new SqlDataAdapter(comando).Fill(titulo);
                    }
                    finally
                    {
                        if (abriu)
                            comando.Connection.Close();
                    }
                }

                // With no match, the fee keeps what the projection set: Numero stays the return's
                // own number and CodFinanceiroTitulos keeps its default.
                if (titulo.Rows.Count > 0)
                {
                    tarifa.CodFinanceiroTitulos = ConversorHelper.Int(titulo.Rows[0]["Cod"]);
                    tarifa.CodClientes = ConversorHelper.Int(titulo.Rows[0]["CodClientes"]);
                    tarifa.Numero = ConversorHelper.String(titulo.Rows[0]["Numero"]);
                }

                // For example, a 2.50 fee matched to receivable 10 can be posted, while a zero fee
                // or one with no receivable found cannot.
                tarifa.PermiteLancar = tarifa.CodFinanceiroTitulos > 0 && tarifa.ValorTarifa > 0;
            }

            // Each fee is returned, including those that cannot be posted, so the panel can still
            // show them.
            return tarifas;
        }
    }
}
