/*
 * Builds the list of bank return records for a returns panel, each matched with the financial
 * titles it pays. The constructor keeps the filters and a database context, which every method
 * shares. CarregarDadosBoletos projects return rows joined with their bank and narrows them
 * through AplicarFiltrosConsulta. For each return it then finds matching titles with raw SQL and
 * splits the tariff, the paid amount and any payment difference across them. When value checking
 * is enabled, it also gets a corrected value per title from an external API through
 * PostCorrigeTituloRetorno, and finally returns the entries ordered by import date and return
 * code.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos
{
    using Evvavex.Serialization.Json;
    using Evvavex.Util;
    using LinqKit;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Entidades;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
    using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
    using Jalritor.Util.API;
    using Jalritor.Util.API.Entidades;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Entity;
    using System.Linq;
    using System.Text;

    public partial class ConsultarTitulos
    {
        /// <summary>
        /// Context used for LINQ queries, raw SQL through GerarTabela, and the general
        /// configuration read through ConfGeral.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Filters that drive both the LINQ predicate and the per-record branches: Impressao,
        /// TipoPainelRetornos and RotinaAutomatica.
        /// </summary>
        private MV_Filtros _filtros;

        /// <summary>
        /// When no context is passed, the class creates its own; passing one lets the caller share
        /// its context with this class and with the Retornos helper.
        /// </summary>
        public ConsultarTitulos(MV_Filtros filtros, DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
        }

        /// <summary>
        /// Returns one entry per matched title, one summary entry per return when printing, or one
        /// entry per return whose titles were not found; the accumulators below live across the
        /// loop and are reset per return or per row.
        /// </summary>
        public List<MV_Titulos> CarregarDadosBoletos()
        {
            StringBuilder consulta = new StringBuilder();
            DataTable tabelaRetorno = new DataTable();
            List<MV_Titulos> lboletos;
            List<MV_Titulos> lboletosRetorno = new List<MV_Titulos>();
            MV_Titulos titulo;
            decimal ValorRecalculadoTarifa = 0;
            decimal ValorRecalculadoPago = 0;
            decimal ValorRecalculadoPagoBoleto = 0;
            decimal DiferencaValorTarifa = 0;
            decimal DiferencaValorPago = 0;
            decimal DiferencaValorNovoPago = 0;
            decimal ValorRecalculadoNovoPago = 0;
            decimal valorTituloCorrigidoPagamento = 0;
            string situacaoAbreviatura = string.Empty;
            string situacaoDescricao = string.Empty;
            bool calcularMulta = true;

            // Set only for the configured client code below; when true, every title's tariff share
            // is forced to 0 in the split further down.
            bool empresaSomenteParcialTarifa = false;

            TAB_ConfiguradorGeral confgeral = _db.ConfGeral;
            // Only the value 1 turns on the corrected-value calculation through the external API
            // and the highlight against it.
            byte habilitarConferenciaValoresBoletos = ConversorHelper.Byte(confgeral.HabilitarConferenciaValoresBoletos);

            if (confgeral.CodigoCliente == 1406) // As tarifas enviadas no retorno do Pix devem ser parciais e só abatidas na geração do PDF.
                empresaSomenteParcialTarifa = true;

            // Deferred query: nothing reaches the database until ToList applies the filters.
            var queryTitulosRetornos = from r in _db.TAB_FinanceiroTitulosCobrancasRetornos
                                       join banc in _db.TAB_Bancos on r.CodBancos equals banc.Cod
                                       select new MV_Titulos
                                       {
                                           // NumeroImpressao copies Numero so the return's number
                                           // survives after Numero is replaced by the title's
                                           // document number for matched titles.
                                           CodFinanceiroTitulosCobrancasRetornos = r.Cod,
                                           Baixa = r.Baixa,
                                           CodBancos = r.CodBancos,
                                           BancoSistema = banc.Cod + " - " + banc.Descricao,
                                           NumeroBanco = banc.NumeroBanco ?? 0,
                                           NumeroBancoArquivo = r.NumeroBancoArquivo,
                                           Cliente = r.Cliente,
                                           DataCredito = r.DataCredito,
                                           DataEmissao = r.DataEmissao,
                                           NomeArquivo = r.NomeArquivo ?? "",
                                           DataImportacao = r.DataImportacao,
                                           DataOcorrencia = r.DataOcorrencia,
                                           DataPagamento = r.DataPagamento,
                                           DataPagamentoBoleto = r.DataPagamentoBoleto,
                                           DataTarifa = r.DataTarifa,
                                           DataVencimento = r.DataVencimento,
                                           Desconto = r.Desconto,
                                           IDTransacaoPix = r.IDTransacaoPix,
                                           IntermediadorPagamentoIDTransacao = r.IntermediadorPagamentoIDTransacao ?? 0,
                                           Juros = r.Juros,
                                           Multa = r.Multa,
                                           NossoNumero = r.NossoNumero,
                                           Numero = r.Numero,
                                           NumeroImpressao = r.Numero,
                                           OcorrenciaCodigoRetorno = r.OcorrenciaCodigoRetorno,
                                           OcorrenciaCodigoMotivo = r.OcorrenciaCodigoMotivo,
                                           Tarifa = r.Tarifa,
                                           TipoRetorno = r.TipoRetorno,
                                           Valor = r.Valor,
                                           ValorPago = r.ValorPago,
                                           ValorRecebido = r.ValorRecebido,
                                           ValorRecebidoTitulo = r.ValorRecebidoTitulo,
                                           ValorTarifa = r.ValorTarifa,
                                           ValorTitulo = r.ValorTitulo,
                                           AgenciaBancoSistema = banc.Agencia,
                                           ContaBancoSistema = banc.Conta,
                                           IDGuid = r.IDGuid.ToString(),
                                           Layout = r.Layout,
                                           DataFiltro = r.Layout == Jalritor.Boleto.Layout.API
                                               ? (r.DataOcorrencia ?? r.DataPagamentoBoleto ?? r.DataCredito ?? r.DataPagamento ?? r.DataTarifa)
                                               : ((r.Baixa || r.Tarifa)
                                                 ? (r.DataOcorrencia ?? r.DataCredito ?? r.DataPagamento ?? r.DataTarifa)
                                                 : (r.DataOcorrencia ?? r.DataCredito ?? r.DataPagamentoBoleto ?? r.DataPagamento)),
                                       };
            
            // Applies the predicate in the database and materializes the returns before the
            // per-record SQL lookups begin.
            lboletos = AplicarFiltrosConsulta(queryTitulosRetornos).ToList();

            // Supplies the SQL fragment that matches a title or occurrence by nosso número, Pix
            // transaction id and bank number for a given table alias.
            Retornos retornos = new Retornos(_filtros, _db);

            foreach (MV_Titulos boleto in lboletos)
            {
                // The maintenance panel skips the title lookup entirely.
                if (_filtros.TipoPainelRetornos != TipoPainelRetornos.Manutencao)
                {
                    // The builder is reused for every return, so it must be cleared before each
                    // query.
                    consulta.Clear();
                    consulta.AppendLine(" Select tit.*, ");
                    consulta.AppendLine("    cli.Cod as CodClientes, ");
                    consulta.AppendLine("    cli.Descricao as Cliente, ");
                    // The isnull wrappers give 0 or an empty string for titles with no document
                    // type, situation or company, so the later conversions never read DBNull from
                    // these columns.
                    consulta.AppendLine("    isnull(td.CodPlanoContas7, 0) as CodPlanoContasVariacaoPositiva, ");
                    consulta.AppendLine("    isnull(sit.Abreviatura, '') AS SituacaoAbreviatura, ");
                    consulta.AppendLine("    isnull(sit.Descricao, '') AS SituacaoDescricao, ");
                    consulta.AppendLine("    isnull(emp.Descricao, '') AS EmpresaTitulo ");
                    consulta.AppendLine(" From TAB_FinanceiroTitulos tit ");
                    consulta.AppendLine(" Inner Join TAB_Clientes cli on cli.cod = tit.CodClientes ");
                    consulta.AppendLine(" Left Join TAB_FinanceiroTipoDocumentos td on td.Cod = tit.CodFinanceiroTipoDocumentos ");
                    consulta.AppendLine(" Left Join TAB_FinanceiroTitulosSituacao sit on sit.Cod = tit.CodFinanceiroTitulosSituacao ");
                    consulta.AppendLine(" Left Join TAB_Empresas emp on tit.CodEmpresas = emp.Cod ");

                    // Matches are confined to titles of the same bank as the return.
                    consulta.AppendLine($" Where tit.CodBancos = {boleto.CodBancos} ");
                    consulta.AppendLine(" And " + retornos.AplicarFiltroTitulos(boleto.NossoNumero, boleto.IDTransacaoPix, "tit",
                        boleto.NumeroBanco) + " ");

                    // Runs the SQL and loads the rows into a DataTable named "tab"; zero rows
                    // triggers the broader search below.
                    tabelaRetorno = _db.GerarTabela(consulta.ToString(), "tab");

                    if (tabelaRetorno.Rows.Count == 0) // Se não encontrou pesquisa na tabela de títulos, tenta na tabela de ocorrências.
                    {
                        consulta.Clear();
                        consulta.AppendLine(" Select tit.*, ");
                        consulta.AppendLine("    cli.Cod as CodClientes, ");
                        consulta.AppendLine("    cli.Descricao as Cliente, ");
                        consulta.AppendLine("    isnull(td.CodPlanoContas7, 0) as CodPlanoContasVariacaoPositiva, ");
                        consulta.AppendLine("    isnull(sit.Abreviatura, '') AS SituacaoAbreviatura, ");
                        consulta.AppendLine("    isnull(sit.Descricao, '') AS SituacaoDescricao, ");
                        consulta.AppendLine("    isnull(emp.Descricao, '') AS EmpresaTitulo ");
                        // The index hint forces IDX_CodBancosNossoNumero for this wider search.
                        consulta.AppendLine(" From TAB_FinanceiroTitulos tit with (index(IDX_CodBancosNossoNumero)) ");
                        consulta.AppendLine(" Inner Join TAB_Clientes cli on cli.cod = tit.CodClientes ");
                        consulta.AppendLine(" Left Join TAB_FinanceiroTipoDocumentos td on td.Cod = tit.CodFinanceiroTipoDocumentos ");
                        consulta.AppendLine(" Left Join TAB_FinanceiroTitulosSituacao sit on sit.Cod = tit.CodFinanceiroTitulosSituacao ");
                        consulta.AppendLine(" Left Join TAB_Empresas emp on tit.CodEmpresas = emp.Cod ");
                        consulta.AppendLine($" Where tit.CodBancos = {boleto.CodBancos} ");

                        // The resulting condition is CodBancos = X AND (1 = 1 AND filter on tit OR
                        // tit.Cod IN subquery); since AND binds tighter than OR, a title matches
                        // either by its own columns or through an occurrence.
                        consulta.AppendLine(" AND ( 1 = 1 ");

                        consulta.AppendLine(" And " + retornos.AplicarFiltroTitulos(boleto.NossoNumero, boleto.IDTransacaoPix, "tit",
                        boleto.NumeroBanco) + " ");

                        // Picks titles referenced by any occurrence row that meets the same
                        // matching fragment.
                        consulta.AppendLine("      OR tit.Cod IN ( ");
                        consulta.AppendLine("          Select oc.CodFinanceiroTitulos ");
                        consulta.AppendLine("          From TAB_FinanceiroOcorrencias oc with (index(IDX_NossoNumero)) ");
                        consulta.AppendLine("          Where 1 = 1 ");

                        // Same fragment as above, applied to the occurrences alias "oc".
                        consulta.AppendLine(" And " + retornos.AplicarFiltroTitulos(boleto.NossoNumero, boleto.IDTransacaoPix, "oc",
                        boleto.NumeroBanco) + " ");

                        // Closes the IN subquery, and the next line closes the group opened by
                        // "AND ( 1 = 1".
                        consulta.AppendLine("      ) ");
                        consulta.AppendLine(" ) ");

                        tabelaRetorno = _db.GerarTabela(consulta.ToString(), "tab");
                    }
                }

                // At least one title matched this return.
                if (tabelaRetorno.Rows.Count > 0)
                {
                    // Printing keeps one entry per return and takes only the client code, plus the
                    // client name when the return has none, from the first matched row.
                    if (this._filtros.Impressao)
                    {
                        lboletosRetorno.Add(new MV_Titulos()
                        {
                            CodBancos = boleto.CodBancos,
                            BancoSistema = boleto.BancoSistema,
                            OcorrenciaCodigoMotivo = boleto.OcorrenciaCodigoMotivo,
                            OcorrenciaCodigoRetorno = boleto.OcorrenciaCodigoRetorno,
                            CodClientes = ConversorHelper.Int(tabelaRetorno.Rows[0]["CodClientes"]),
                            Cliente = string.IsNullOrWhiteSpace(boleto.Cliente) == true ? ConversorHelper.String(ConversorHelper.String(tabelaRetorno.Rows[0]["Cliente"])) : boleto.Cliente,
                            NumeroImpressao = boleto.NumeroImpressao,
                            NossoNumero = boleto.NossoNumero,
                            Valor = boleto.Valor,
                            ValorRecebido = boleto.ValorRecebido,
                            Juros = boleto.Juros,
                            ValorTarifa = boleto.ValorTarifa,
                            Multa = boleto.Multa,
                            Desconto = boleto.Desconto,
                            DataEmissao = (boleto.DataEmissao),
                            DataVencimento = (boleto.DataVencimento),
                            DataPagamento = (boleto.DataPagamento),
                            TipoRetorno = boleto.TipoRetorno
                        });
                    }
                    else
                    {
                        // Sum of Valor over all matched titles; compared with the return's paid
                        // value to find the difference to spread.
                        decimal valorTotalOriginal = ConversorHelper.Decimal(tabelaRetorno.Compute("Sum(Valor)", ""));
                        // Reset per return so splits from a previous return do not leak into this
                        // one.
                        valorTituloCorrigidoPagamento = 0;
                        DiferencaValorTarifa = 0;
                        DiferencaValorPago = 0;
                        DiferencaValorNovoPago = 0;

                        for (int i = 0; i <= tabelaRetorno.Rows.Count - 1; i++)
                        {
                            // Per-row shares start at zero; the new-paid share stays zero when the
                            // totals already agree.
                            ValorRecalculadoTarifa = 0;
                            ValorRecalculadoPago = 0;
                            ValorRecalculadoNovoPago = 0;

                            // Each matched title gets its own entry combining return data with the
                            // title's columns.
                            titulo = new MV_Titulos();
                            titulo.IDGuid = boleto.IDGuid;
                            titulo.CodFinanceiroTitulosCobrancasRetornos = boleto.CodFinanceiroTitulosCobrancasRetornos;
                            titulo.CodFinanceiroTitulos = ConversorHelper.Int(tabelaRetorno.Rows[i]["Cod"]);
                            titulo.CodBancos = boleto.CodBancos;
                            titulo.NumeroBanco = boleto.NumeroBanco;
                            titulo.NumeroBancoArquivo = boleto.NumeroBancoArquivo;
                            titulo.CodFinanceiroTipoDocumentos = ConversorHelper.Int(tabelaRetorno.Rows[i]["CodFinanceiroTipoDocumentos"]);
                            titulo.CodPlanoContasVariacaoPositiva = ConversorHelper.Int(tabelaRetorno.Rows[i]["CodPlanoContasVariacaoPositiva"]);
                            titulo.CodClientes = ConversorHelper.Int(tabelaRetorno.Rows[i]["CodClientes"]);
                            titulo.Cliente = (string.IsNullOrWhiteSpace(boleto.Cliente) == true) ? ConversorHelper.String(ConversorHelper.String(tabelaRetorno.Rows[i]["Cliente"])) : boleto.Cliente;
                            titulo.AgenciaBancoSistema = boleto.AgenciaBancoSistema;
                            titulo.ContaBancoSistema = boleto.ContaBancoSistema;
                            titulo.EmpresaTitulo = ConversorHelper.String(tabelaRetorno.Rows[i]["EmpresaTitulo"]);
                            titulo.BancoSistema = boleto.BancoSistema;
                            titulo.NossoNumero = boleto.NossoNumero;
                            titulo.Numero = ConversorHelper.String(tabelaRetorno.Rows[i]["Numero"]); // Numero Documento;
                            titulo.TipoRetorno = boleto.TipoRetorno;
                            titulo.NomeArquivo = boleto.NomeArquivo;
                            titulo.DataImportacao = boleto.DataImportacao;
                            titulo.DataCredito = boleto.DataCredito;
                            titulo.DataVencimento = ConversorHelper.DateNull(tabelaRetorno.Rows[i]["DataVencimento"]);
                            // Open balance of the title, for example Valor 100 minus ValorPago 30
                            // gives 70.
                            titulo.Saldo = ConversorHelper.Decimal(tabelaRetorno.Rows[i]["Valor"]) - ConversorHelper.Decimal(tabelaRetorno.Rows[i]["ValorPago"]);
                            titulo.TaxaBancaria = ConversorHelper.Decimal(tabelaRetorno.Rows[i]["TaxaBancaria"]);
                            titulo.DataPagamento = boleto.DataPagamento;
                            titulo.DataPagamentoBoleto = boleto.DataPagamentoBoleto;
                            titulo.DataTarifa = boleto.DataTarifa;
                            titulo.ValorPago = boleto.ValorPago;
                            // Keeps the paid value reported by the return, because ValorPago is
                            // replaced by this title's share further down.
                            titulo.ValorPagoBoleto = boleto.ValorPago;
                            titulo.ValorTitulo = boleto.ValorTitulo;
                            titulo.Valor = boleto.Valor;
                            titulo.IntermediadorPagamentoIDTransacao = boleto.IntermediadorPagamentoIDTransacao;
                            titulo.NumeroImpressao = boleto.NumeroImpressao;
                            titulo.ValorRecebido = boleto.ValorRecebido;
                            titulo.Juros = boleto.Juros;
                            titulo.Multa = boleto.Multa;
                            titulo.Desconto = boleto.Desconto;
                            titulo.DataOcorrencia = boleto.DataOcorrencia;
                            titulo.DataEmissao = boleto.DataEmissao;
                            titulo.IDTransacaoPix = boleto.IDTransacaoPix;
                            titulo.OcorrenciaCodigoRetorno = boleto.OcorrenciaCodigoRetorno;
                            titulo.OcorrenciaCodigoMotivo = boleto.OcorrenciaCodigoMotivo;

                            // Value checking: the external API computes the title value with
                            // interest and fine as of the boleto payment date.
                            if (habilitarConferenciaValoresBoletos == 1)
                            {
                                ValorRecalculadoPagoBoleto = 0;

                                // Reset per row so only rows after the first, in a multi-title
                                // return, skip the fine.
                                calcularMulta = true;

                                // Se a quantidade de títulos do retorno for maior que 1, aplica a multa apenas no primeiro título correspondente.
                                if (tabelaRetorno.Rows.Count > 1 && i > 0)
                                    calcularMulta = false;

                                // Recalcula a multa e os juros do título
                                ValorRecalculadoPagoBoleto = PostCorrigeTituloRetorno(ConversorHelper.Int(tabelaRetorno.Rows[i]["Cod"]), ConversorHelper.Date(boleto.DataPagamentoBoleto)
                                    .ToString("dd/MM/yyyy"), ConversorHelper.Date(tabelaRetorno.Rows[i]["DataVencimento"]).ToString("dd/MM/yyyy"), boleto.ValorTitulo, calcularMulta);

                                // The API result is formatted through FormatHelper.Valor with 2
                                // and 2 and parsed back before it is summed and compared.
                                ValorRecalculadoPagoBoleto = ConversorHelper.Decimal(FormatHelper.Valor(ValorRecalculadoPagoBoleto, 2, 2));

                                // Running total of corrected values for this return, applied to
                                // its entries after the loop when several titles matched.
                                valorTituloCorrigidoPagamento += ValorRecalculadoPagoBoleto;

                                // With a single title the corrected value and highlight are set at
                                // once; multi-title returns wait for the total after the loop.
                                if (tabelaRetorno.Rows.Count == 1)
                                {
                                    titulo.ValorCorrigido = ValorRecalculadoPagoBoleto;

                                    if (ValorRecalculadoPagoBoleto != titulo.ValorPagoBoleto)
                                        titulo.Cor = "#FFB598";
                                }
                            }
                            else
                            {
                                // Without value checking no corrected value exists, and the
                                // highlight compares the return's paid value with the title's own
                                // Valor.
                                titulo.ValorCorrigido = 0;

                                // Se valor pago for menor que o valor do título, pinta de laranjinha, valor divergente da cobrança.
                                if (boleto.ValorPago < ConversorHelper.Decimal(tabelaRetorno.Rows[i]["Valor"]))
                                    titulo.Cor = "#FFB598";
                            }

                            // Divide o valor da tarifa entre os títulos, a ultima parcela pega a diferença do valor para chegar ao total da tarifa.
                            if (i == tabelaRetorno.Rows.Count - 1)
                            {
                                // The last row takes the remainder. Example: tariff 10 over 3
                                // titles; if each earlier share comes out as 3.33, the last gets
                                // 10 - 6.66 = 3.34, so the shares add up to the tariff.
                                ValorRecalculadoTarifa = ConversorHelper.Decimal(boleto.ValorTarifa) - DiferencaValorTarifa;
                            }
                            else
                            {
                                // Earlier rows get an even share of the tariff, formatted and
                                // parsed back to decimal, and the running sum is kept for the last
                                // row.
                                ValorRecalculadoTarifa = ConversorHelper.Decimal(FormatHelper.Valor(ConversorHelper.Decimal(boleto.ValorTarifa) / tabelaRetorno.Rows.Count, 2, 2));
                                DiferencaValorTarifa += ValorRecalculadoTarifa;
                            }

                            // A negative remainder is clamped to 0, and the partial-tariff flag
                            // zeroes every share.
                            if (empresaSomenteParcialTarifa || ValorRecalculadoTarifa < 0)
                                ValorRecalculadoTarifa = 0;

                            titulo.ValorTarifa = ValorRecalculadoTarifa;


                            // Calcula o proporcional de pagamento de cada parcela, a ultima parcela pega a diferença do valor pago.
                            if (i == tabelaRetorno.Rows.Count - 1)
                            {
                                // The last title takes what is left of the paid value. Example:
                                // paid 150 with balances 100 and 80 gives 100 to the first title
                                // and 150 - 100 = 50 to the second.
                                ValorRecalculadoPago = ConversorHelper.Decimal(boleto.ValorPago) - DiferencaValorPago;
                            }
                            else
                            {
                                // Rows other than the last receive their whole open balance, not a
                                // proportion of the payment.
                                ValorRecalculadoPago = ConversorHelper.Decimal(FormatHelper.Valor(titulo.Saldo, 2, 2));
                                DiferencaValorPago += ValorRecalculadoPago;
                            }

                            titulo.ValorPago = ValorRecalculadoPago;


                            // Registrar diferença de desconto, caso o banco cobrou sem liquidar a diferença.
                            // Valor do titulo e Valor que vem do retorno, é usado para registra diferença com o retorno e manter o valor das duplicatas.;
                            if (valorTotalOriginal != ConversorHelper.Decimal(boleto.ValorPago))
                            {
                                // Spreads the gap between the paid value and the titles' total.
                                // Example: total 200, paid 190, two titles; the first gets -10 / 2
                                // = -5 and the last gets -10 - (-5) = -5.
                                if (i == tabelaRetorno.Rows.Count - 1)
                                {
                                    ValorRecalculadoNovoPago = ConversorHelper.Decimal(boleto.ValorPago) - valorTotalOriginal - DiferencaValorNovoPago;
                                }
                                else
                                {
                                    ValorRecalculadoNovoPago = ConversorHelper.Decimal(FormatHelper.Valor((ConversorHelper.Decimal(boleto.ValorPago) - valorTotalOriginal) / tabelaRetorno.Rows.Count, 2, 2));
                                    DiferencaValorNovoPago += ValorRecalculadoNovoPago;
                                }
                            }

                            // Link to the settlement page for this title, passing the title code,
                            // its Valor plus its share of the difference (100 + -5 gives 95), its
                            // tariff share, the bank and the return's payment date; string.Format
                            // uses the current culture for the numbers.
                            titulo.Link = ("FN_LancamentosBaixas.aspx?" +
                                                 string.Format("Cod={0}", ConversorHelper.Int(tabelaRetorno.Rows[i]["Cod"])) +
                                                 string.Format("&Valor={0}", ConversorHelper.Decimal(tabelaRetorno.Rows[i]["Valor"]) + ValorRecalculadoNovoPago) +
                                                 string.Format("&Tarifa={0}", ValorRecalculadoTarifa) +
                                                 string.Format("&CodBancos={0}", boleto.CodBancos) +
                                                 string.Format("&Data={0}", boleto.DataPagamento));

                            // A title with some payment recorded and a balance left is marked for
                            // manual settlement; one with no payment and a balance is "Aberto"; a
                            // balance of zero or less leaves Status empty.
                            if (ConversorHelper.Decimal(tabelaRetorno.Rows[i]["ValorPago"]) > 0)
                                titulo.Status = (titulo.Saldo > 0) ? "Baixar Manual" : string.Empty;
                            else
                                titulo.Status = (titulo.Saldo > 0) ? "Aberto" : string.Empty;

                            // Situation texts come through isnull in the SQL; blank values are
                            // normalized to an empty string.
                            situacaoAbreviatura = ConversorHelper.String(tabelaRetorno.Rows[i]["SituacaoAbreviatura"]);
                            situacaoDescricao = ConversorHelper.String(tabelaRetorno.Rows[i]["SituacaoDescricao"]);

                            titulo.SituacaoAbreviatura = (!String.IsNullOrWhiteSpace(situacaoAbreviatura)) ? situacaoAbreviatura : string.Empty;
                            titulo.SituacaoDescricao = (!String.IsNullOrWhiteSpace(situacaoDescricao)) ? situacaoDescricao : string.Empty;

                            lboletosRetorno.Add(titulo);
                        }

                        // For multi-title returns, the summed corrected value goes to every entry
                        // whose NossoNumero equals the first row's NossoNumero column. The scan
                        // covers the whole list built so far, not only this return's entries, and
                        // compares the sum against each entry's ValorPagoBoleto.
                        if (habilitarConferenciaValoresBoletos == 1 && tabelaRetorno.Rows.Count > 1) // Seta o valor corrigido nos títulos com o mesmo nosso número.
                        {
                            foreach (MV_Titulos tit in lboletosRetorno)
                            {
                                if (tit.NossoNumero == ConversorHelper.String(tabelaRetorno.Rows[0]["NossoNumero"]))
                                {
                                    tit.ValorCorrigido = valorTituloCorrigidoPagamento;

                                    if (valorTituloCorrigidoPagamento != tit.ValorPagoBoleto)
                                        tit.Cor = "#FFB598";
                                }
                            }
                        }
                    }
                }
                else
                {
                    // No title matched: one entry carries the return's own data, with empty
                    // status, color and situation.
                    titulo = new MV_Titulos();
                    titulo.CodBancos = boleto.CodBancos;
                    titulo.BancoSistema = boleto.BancoSistema;
                    titulo.IDGuid = boleto.IDGuid;
                    titulo.CodFinanceiroTitulosCobrancasRetornos = boleto.CodFinanceiroTitulosCobrancasRetornos;
                    titulo.NumeroBancoArquivo = boleto.NumeroBancoArquivo;
                    titulo.NomeArquivo = boleto.NomeArquivo;
                    titulo.DataImportacao = boleto.DataImportacao;
                    titulo.TipoRetorno = boleto.TipoRetorno;
                    titulo.NossoNumero = boleto.NossoNumero;
                    titulo.DataCredito = boleto.DataCredito;
                    titulo.DataPagamentoBoleto = boleto.DataPagamentoBoleto;
                    titulo.DataTarifa = boleto.DataTarifa;
                    titulo.ValorPago = boleto.ValorPago;
                    titulo.ValorTarifa = boleto.ValorTarifa;

                    titulo.IntermediadorPagamentoIDTransacao = boleto.IntermediadorPagamentoIDTransacao;
                    titulo.Status = string.Empty;
                    titulo.Cor = string.Empty;
                    titulo.SituacaoAbreviatura = string.Empty;
                    titulo.SituacaoDescricao = string.Empty;


                    titulo.NumeroImpressao = boleto.NumeroImpressao;
                    titulo.ValorRecebido = boleto.ValorRecebido;
                    titulo.Juros = boleto.Juros;
                    titulo.Multa = boleto.Multa;
                    titulo.Desconto = boleto.Desconto;
                    titulo.DataOcorrencia = boleto.DataOcorrencia;
                    titulo.DataEmissao = boleto.DataEmissao;
                    titulo.IDTransacaoPix = boleto.IDTransacaoPix;
                    titulo.OcorrenciaCodigoRetorno = boleto.OcorrenciaCodigoRetorno;
                    titulo.OcorrenciaCodigoMotivo = boleto.OcorrenciaCodigoMotivo;

                    // Printing and maintenance keep the return's client and dates; other panels
                    // show the not-found text in place of the client.
                    if (this._filtros.Impressao || this._filtros.TipoPainelRetornos == TipoPainelRetornos.Manutencao)
                    {
                        titulo.Cliente = boleto.Cliente;
                        titulo.DataVencimento = boleto.DataVencimento;
                        titulo.DataPagamento = boleto.DataPagamento;
                    }
                    else
                    {
                        titulo.Cliente = "Título não encontrado";
                    }

                    lboletosRetorno.Add(titulo);
                }
            }

            // Final order is import date, then return code; LINQ OrderBy is stable, so the titles
            // of one return keep their row order.
            lboletosRetorno = lboletosRetorno.OrderBy(x => x.DataImportacao).ThenBy(x => x.CodFinanceiroTitulosCobrancasRetornos).ToList();

            return lboletosRetorno;
        }

        /// <summary>
        /// Builds a LinqKit predicate that starts from true and gains AND conditions from the
        /// filters; AsExpandable lets Entity Framework translate the combined lambdas.
        /// </summary>
        private IQueryable<MV_Titulos> AplicarFiltrosConsulta(IQueryable<MV_Titulos> query)
        {
            var predicate = PredicateBuilder.True<MV_Titulos>();
            // Converted once and captured by the date-range lambdas below.
            var dataInicial = ConversorHelper.Date(_filtros.DataInicial);
            var dataFinal = ConversorHelper.Date(_filtros.DataFinal);

            // The automatic routine filters only by panel type and the listed IDGuid values, with
            // no bank, date or print conditions.
            if (_filtros.RotinaAutomatica)
            {

                switch (_filtros.TipoPainelRetornos)
                {
                    case TipoPainelRetornos.Boletos:
                        predicate = predicate.And(x => x.Baixa == true);
                        break;
                    case TipoPainelRetornos.Tarifas:
                        predicate = predicate.And(x => x.Tarifa == true);
                        break;
                }

                // IDGuid is the string form of the return's GUID from the projection, so IDsGuids
                // must hold strings in the same format.
                predicate = predicate.And(x => this._filtros.IDsGuids.Contains(x.IDGuid));
            }
            else
            {
                // An explicit bank with a positive code limits the query to that bank.
                if (_filtros.TAB_Bancos != null && _filtros.TAB_Bancos.Cod > 0)
                {
                    predicate = predicate.And(x => x.CodBancos == _filtros.TAB_Bancos.Cod);
                }
                else
                {
                    // Otherwise only banks returned by the permission check with EmiteBoletos and
                    // RealizaMovimentacao set are allowed; an empty list makes the Contains
                    // condition match nothing.
                    var filtroscc = new MV_BancosFiltros() { EmiteBoletos = true, RealizaMovimentacao = true };
                    var codigosBancos = (new Permissao(_db).BancosPermissoes(filtroscc)).Select(x => x.Cod).ToList();

                    predicate = predicate.And(x => codigosBancos.Contains(x.CodBancos));
                }

                // Printing excludes tariff records, accepts any Baixa value and applies the date
                // range.
                if (_filtros.Impressao)
                {
                    predicate = predicate.And(x => x.Tarifa == false);
                    // TruncateTime compares dates only, so both bounds include whole days; a
                    // DataFinal of the 10th still admits a record at 18:00 on the 10th.
                    predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataFiltro) >= DbFunctions.TruncateTime(dataInicial) &&
                        DbFunctions.TruncateTime(x.DataFiltro) <= DbFunctions.TruncateTime(dataFinal));

                }
                else
                {
                    // Boletos and Tarifas panels each require their flag plus the date range.
                    switch (_filtros.TipoPainelRetornos)
                    {
                        case TipoPainelRetornos.Boletos:
                            predicate = predicate.And(x => x.Baixa == true);
                            predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataFiltro) >= DbFunctions.TruncateTime(dataInicial) &&
                                DbFunctions.TruncateTime(x.DataFiltro) <= DbFunctions.TruncateTime(dataFinal));

                            break;
                        case TipoPainelRetornos.Tarifas:
                            predicate = predicate.And(x => x.Tarifa == true);
                            predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataFiltro) >= DbFunctions.TruncateTime(dataInicial) &&
                                DbFunctions.TruncateTime(x.DataFiltro) <= DbFunctions.TruncateTime(dataFinal));

                            break;
                        // Maintenance uses no date range; its subtype picks baixa, tariff or other
                        // movements, and any other subtype adds no type condition.
                        case TipoPainelRetornos.Manutencao:

                            switch (_filtros.TipoCobrancasRetornosManutencao)
                            {
                                case TipoPainelCobrancasRetornosManutencao.Boletos:
                                    predicate = predicate.And(x => x.Baixa == true);
                                    break;
                                case TipoPainelCobrancasRetornosManutencao.Tarifas:
                                    predicate = predicate.And(x => x.Tarifa == true);
                                    break;
                                case TipoPainelCobrancasRetornosManutencao.OutrosMovimentos:
                                    // Other movements are records that are neither a baixa nor a
                                    // tariff.
                                    predicate = predicate.And(x => x.Baixa == false && x.Tarifa == false);
                                    break;
                                default:
                                    break;
                            }

                            // Filtros válidos apenas para o Painel de Manutenção.
                            if (!string.IsNullOrWhiteSpace(_filtros.NomeArquivo))
                                predicate = predicate.And(x => x.NomeArquivo.Contains(_filtros.NomeArquivo));

                            // DateTime.MinValue means no import date was given; otherwise the
                            // import day must match exactly, ignoring time.
                            if (_filtros.DataImportacao != DateTime.MinValue)
                                predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataImportacao) == DbFunctions.TruncateTime(_filtros.DataImportacao));

                            break;
                        // Any other panel type adds no condition beyond the bank filter.
                        default: break;
                    }
                }
            }

            // Expands the predicate so the combined expression is translated into SQL and runs in
            // the database.
            return query.AsExpandable().Where(predicate);
        }

        /// <summary>
        /// Posts one title's data to the system's external API and returns the decimal from the
        /// response's Objeto; a missing external address throws RegraDeNegocioException before any
        /// request is made.
        /// </summary>
        private decimal PostCorrigeTituloRetorno(int cod, string dataPagamento, string dataVencimento, decimal valor, bool calcularMulta)
        {
            string EnderecoURL = _db.ConfGeral.EnderecoExternoSistema;

            if (string.IsNullOrWhiteSpace(EnderecoURL))
                throw new RegraDeNegocioException("É necessário configurar o endereço externo do sistema no configurador geral, guia parâmetros.");

            // Drops a single trailing slash so joining with the path, which starts with '/', does
            // not produce a double slash.
            if (EnderecoURL.Last().Equals('/'))
                EnderecoURL = EnderecoURL.Substring(0, EnderecoURL.Length - 1);

            Dictionary<string, object> objEnvio = new Dictionary<string, object>();

            // The key names form the JSON body the endpoint reads; the dates arrive as dd/MM/yyyy
            // strings, and valor uses decimal.ToString, which follows the current culture.
            objEnvio.Add("cod", cod);
            objEnvio.Add("dataPagamento", dataPagamento);
            objEnvio.Add("dataVencimento", dataVencimento);
            objEnvio.Add("valor", valor.ToString());
            objEnvio.Add("calcularMulta", calcularMulta);

            Comunicacao com = new Comunicacao(EnderecoURL, "/api/Financeiro/CorrigeTituloRetorno", "");

            // The response body comes back as a string and is deserialized into RetornoApi below.
            string retornoJson = com.PostJsonAsync("", objEnvio);

            RetornoApi retornoAPI = JsonHelper.DeserializeObject<RetornoApi>(retornoJson);

            // Objeto is converted to decimal and used as the corrected title value.
            return ConversorHelper.Decimal(retornoAPI.Objeto);
        }
    }
}
