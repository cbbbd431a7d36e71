/*
 * Loads bank return records for the bank held in the filters, from a CNAB file, a bank API or a
 * payment intermediary, then matches them against receivable titles in the database and saves
 * them. CarregarRetornosBoletos picks the source and hands the loaded list to GravarRetornos.
 * GravarRetornos stamps bank and run data on every item, splits the list into settlements, fees
 * and the rest, and enriches the first two groups through AjustarDadosTitulos and
 * AjustarDadosTarifas. Those build SQL in blocks of 100 titles and reuse the same per-bank
 * NossoNumero conditions both as SQL WHERE clauses and as DataTable.Select expressions. The
 * filters object is shared state: the intermediary type written into it during loading later
 * steers those conditions and the value corrections.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos
{
    /// <summary>
    /// Keeps one filters object for a whole run. Loading writes the intermediary type back into
    /// that object, and later steps read it from there.
    /// </summary>
    public class Retornos
    {
        /// <summary>
        /// Used for the configured client code and for raw SQL. It is also passed to the API
        /// loader, the intermediary loader and GravarTitulos, so all of them work on this same
        /// instance.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Must carry TAB_Bancos. Almost every method reads it without a null check; only
        /// CarregarRetornosBoletos throws when it is missing.
        /// </summary>
        private IntegracoesBancarias.Entidades.MV_Filtros _filtros;

        public Retornos(IntegracoesBancarias.Entidades.MV_Filtros filtros, DataBaseEntities db = null)
        {
            // A caller that wants the reads and writes on its own context passes it in; otherwise
            // a new context is made.
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
        }

        /// <summary>
        /// The caller's list is only appended to, never replaced. When it is null, the titles are
        /// still saved but nothing is handed back.
        /// </summary>
        public void CarregarRetornosBoletos(ref List<MV_Titulos> titulosRetornos)
        {
            List<MV_Titulos> titulos = null;
            // The bank must be set before anything else, since every branch reads its number or
            // settings.
            if (_filtros.TAB_Bancos == null) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Banco não encontrado para carregar o retorno.");

            // A non-blank path means a CNAB file import; a blank one means an online source.
            if (!string.IsNullOrWhiteSpace(_filtros.DiretorioArquivo))
            {
                // If the path does not exist, titulos stays null and GravarRetornos saves nothing,
                // with no error raised.
                if (System.IO.File.Exists(_filtros.DiretorioArquivo))
                {
                    // The file parser receives the bank's number, NossoNumero type, fee date rule
                    // and the settlement codes from RetornaCodigosLiquidacao. In this branch the
                    // intermediary type in the filters is not recomputed and keeps whatever value
                    // it already had.
                    titulos = new Jalritor.Boleto.Cobranca.Retorno.Retorno().CarregarRetorno(new MV_FiltrosParametros()
                    {
                        TipoRetorno = TipoRetorno.Arquivo,
                        DiretorioArquivo = _filtros.DiretorioArquivo,
                        EmpresaAtiva = _db.ConfGeral.CodigoCliente.GetValueOrDefault(),
                        NumeroBanco = _filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault(),
                        TipoNossoNumero = _filtros.TAB_Bancos.TipoNossoNumero.GetValueOrDefault(),
                        TipoDataLancamentoTarifa = _filtros.TAB_Bancos.TipoDataLancamentoTarifa.GetValueOrDefault(),
                        CodigosLiquidacao = RetornaCodigosLiquidacao(),
                        UpdatePanel = _filtros.UpdatePanel
                    });
                }
            }
            else
            {
                TipoComunicacao tipoComunicacao;
                TipoDeIntermediadorPagamento tipoDeIntermediadorPagamento;
                BancoHelper.NumeroBanco numeroBanco = BancoHelper.PegaCodigoBancoEnumerado(_filtros.TAB_Bancos.NumeroBanco.ToInt());
                tipoDeIntermediadorPagamento = _filtros.TAB_Bancos.IntermediadorPagamento.ToInt().RetornaEnum<TipoDeIntermediadorPagamento>();
                // The Caixa enum case and the value 184 are treated as CNAB whatever the bank's
                // configured communication type, so they never reach the API branch.
                if (numeroBanco == BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL || (int)numeroBanco == 184) tipoComunicacao = TipoComunicacao.ArquivoCNAB; else tipoComunicacao = _filtros.TAB_Bancos.TipoComunicacao;
                // Written back into the shared filters because AplicarFiltroTitulos and
                // AjustarDadosFinanceiroTitulos read it later in this run.
                _filtros.TipoDeIntermediadorPagamento = tipoDeIntermediadorPagamento;
                // The API is used only when both the bank row and the request ask for it.
                // Otherwise an intermediary is tried, and with neither, titulos stays null.
                if (tipoComunicacao == TipoComunicacao.API && _filtros.TipoComunicacao == TipoComunicacao.API)
                {
                    titulos = new API.API(_filtros, _db).CarregarRetornosAPI();
                }
                else if (_filtros.TipoDeIntermediadorPagamento != TipoDeIntermediadorPagamento.NaoUtiliza)
                {
                    IntermediadoresPagamentosRetornos.IntermediadoresPagamentosRetornos intermediadoresPagamentos = new IntermediadoresPagamentosRetornos.IntermediadoresPagamentosRetornos(_filtros, _db);
                    // Intermediary types other than the two handled cases leave titulos null, so
                    // nothing is saved.
                    switch (_filtros.TipoDeIntermediadorPagamento)
                    {
                        case TipoDeIntermediadorPagamento.PulsarPay:
                            titulos = intermediadoresPagamentos.CarregarRetornosPulsarPay();
                            break;
                        case TipoDeIntermediadorPagamento.ModoBank:
                            titulos = intermediadoresPagamentos.CarregarRetornosModoBank();
                            break;
                    }
                }
            }
            // Called on every path, including those that left titulos null.
            GravarRetornos(titulos, ref titulosRetornos);
        }

        /// <summary>
        /// Enriches and saves one loaded batch. Null or empty input does nothing.
        /// </summary>
        private void GravarRetornos(List<MV_Titulos> titulos, ref List<MV_Titulos> titulosRetornos)
        {
            if (titulos != null && titulos.Any())
            {
                var idGuid = _filtros.IDGuid ?? Guid.NewGuid();
                foreach (MV_Titulos item in titulos)
                {
                    // Bank code, bank description, file name and the file's bank number all come
                    // from the filters, so every item of a run carries the same source data.
                    item.CodBancos = _filtros.TAB_Bancos.Cod;
                    item.Banco = _filtros.TAB_Bancos.Descricao;
                    item.NomeArquivo = _filtros.NomeArquivo;
                    item.NumeroBancoArquivo = _filtros.NumeroBancoArquivo;
                    // Every item of one run gets the same Guid: the one in the filters, or one new
                    // Guid made per run.
                    item.IDGuid = idGuid;
                    // For settlements, the title values fall back to the values read from the
                    // return when they are zero or negative. For example, ValorTitulo 0 and Valor
                    // 150.00 gives ValorTitulo 150.00.
                    if (item.Baixa)
                    {
                        if (item.ValorTitulo <= 0) item.ValorTitulo = item.Valor;
                        if (item.ValorRecebidoTitulo <= 0) item.ValorRecebidoTitulo = item.ValorRecebido;
                    }
                }

                // Baixa and Tarifa are tested separately, so an item flagged as both lands in both
                // lists. titulosOutros holds only items with neither flag.
                List<MV_Titulos> titulosBaixas = titulos.Where(x => x.Baixa).ToList();
                List<MV_Titulos> titulosTarifas = titulos.Where(x => x.Tarifa).ToList();
                List<MV_Titulos> titulosOutros = titulos.Except(titulosBaixas).Except(titulosTarifas).ToList();                

                // Both adjustments change the same objects that titulos holds, so their edits are
                // present in the list that is saved.
                if (titulosTarifas.Count > 0) AjustarDadosTarifas(titulosTarifas);
                if (titulosBaixas.Count > 0) AjustarDadosTitulos(titulosBaixas);

                // The loaded list is rebuilt in place in the order settlements, fees, others, so
                // the caller and GravarTitulos both see that order.
                titulos.Clear();
                titulos.AddRange(titulosBaixas);
                titulos.AddRange(titulosTarifas);
                titulos.AddRange(titulosOutros);
                if (titulosRetornos != null) titulosRetornos.AddRange(titulos);

                GravarTitulos gravarTitulos = new GravarTitulos(_db);
                string tipoImportacao = _filtros.TipoImportacao.ToString();
                // For the two automatic routines, the routine's description is appended in
                // parentheses with no space. For example, RotinasAutomaticasAPI with description X
                // gives "RotinasAutomaticasAPI(X)".
                if (_filtros.TipoImportacao == IntegracoesBancarias.Enumerados.TipoImportacao.RotinasAutomaticasFinnet ||
                    _filtros.TipoImportacao == IntegracoesBancarias.Enumerados.TipoImportacao.RotinasAutomaticasAPI) tipoImportacao += "(" + _filtros.DescricaoRorinaAutomatica + ")";
                // Titles are saved first, then their occurrences are recorded against the bank
                // row.
                gravarTitulos.Gravar(titulos, tipoImportacao);
                gravarTitulos.GravarOcorrencias(_filtros.TAB_Bancos, titulos);
            }
        }

        /// <summary>
        /// For the two bank cases below, replaces each title's NossoNumero with the value stored
        /// for API-generated boletos, found by prefix match. Every bank then goes through
        /// AjustarDadosFinanceiroTitulos.
        /// </summary>
        private void AjustarDadosTitulos(List<MV_Titulos> titulos)
        {            
            DataTable dtTitulos = null;
            BancoHelper.NumeroBanco numeroBanco = BancoHelper.PegaCodigoBancoEnumerado(_filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault());
            TipoPesquisaTitulos tipoPesquisaTitulos = TipoPesquisaTitulos.TitulosBoletos;
            // Any other bank leaves dtTitulos null, and the replacement loop is skipped.
            switch (numeroBanco)
            {
                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                    tipoPesquisaTitulos = TipoPesquisaTitulos.TitulosAPIItau;
                    dtTitulos = RetornaTitulos(titulos, tipoPesquisaTitulos);
                    break;
                case (BancoHelper.NumeroBanco)6:
                    tipoPesquisaTitulos = TipoPesquisaTitulos.TitulosAPICaixa;
                    dtTitulos = RetornaTitulos(titulos, tipoPesquisaTitulos);
                    break;
            }

            // Skipped both when no lookup ran and when the lookup found no rows.
            if (dtTitulos?.Rows.Count > 0)
            {
                string nossoNumeroBoletoAux = string.Empty;
                foreach (MV_Titulos titulo in titulos)
                {
                    nossoNumeroBoletoAux = RetornaNossoNumeroBoletoAPI(tipoPesquisaTitulos, dtTitulos, titulo.NossoNumero);
                    // A title with no matching stored boleto keeps its own NossoNumero.
                    if (!string.IsNullOrWhiteSpace(nossoNumeroBoletoAux)) titulo.NossoNumero = nossoNumeroBoletoAux;
                }
            }

            // Runs after the replacement so the database lookup uses the corrected NossoNumero.
            AjustarDadosFinanceiroTitulos(titulos);
        }

        /// <summary>
        /// Fills each settlement from its matching receivable row in three passes. First a lookup
        /// by NossoNumero or Pix id; then a lookup through occurrences for titles that kept no row;
        /// last, a pass that copies values from the first matching row.
        /// </summary>
        private void AjustarDadosFinanceiroTitulos(List<MV_Titulos> titulos)
        {
            DataTable dtTitulos;
            DataTable dtRetornoTitulos = null;
            List<MV_Titulos> titulosOcorrencia = new List<MV_Titulos>();

            dtTitulos = RetornaTitulos(titulos, TipoPesquisaTitulos.TitulosBoletos);
            // Clone copies only the schema; rows are added per title in the loop below.
            if (dtTitulos != null && dtRetornoTitulos == null)  dtRetornoTitulos = dtTitulos.Clone();
            foreach (MV_Titulos titulo in titulos)
            {
                // Each matched title's rows are added to the ones kept before; a title that adds
                // none is caught by the check below.
                int linhasAnteriores = dtRetornoTitulos?.Rows.Count ?? 0;
                if (dtTitulos != null)
                {
                    // The condition text used in the SQL is reused here without an alias, so it
                    // runs as a DataTable.Select expression. Several rows can match, for example
                    // with a prefix LIKE.
                    DataRow[] drLinhas = dtTitulos.Select(AplicarFiltroTitulos(titulo.NossoNumero, titulo.IDTransacaoPix) ?? "");
                    if (drLinhas.Any())
                    {
                        // When the composed number is longer than four characters, only rows of
                        // the same company, number and sequence are kept. This narrows prefix
                        // matches that hit several titles.
                        if (titulo.Numero?.Length > 4)
                        {
                            int pCodigoEmpresa = TextoHelper.Substring(titulo.Numero, 0, 2).ToInt();
                            string pNumero = TextoHelper.Substring(titulo.Numero, 2, titulo.Numero.Length - 4);
                            int pSequencia = TextoHelper.Substring(titulo.Numero, titulo.Numero.Length - 2, 2).ToInt();

                            // The composed number is split as two characters of company code, the
                            // middle as the receivable number and the last two as sequence. For
                            // example, "0112345" gives company 1, number "123" and sequence 45. If
                            // no row matches all three, none is added and the title is sent to
                            // the occurrence lookup.
                            DataRow[] drRetornoLinhas = drLinhas.CopyToDataTable().Select($"CodEmpresas = {pCodigoEmpresa} And Numero = '{pNumero}' And Sequencia = {pSequencia}");
                            if (drRetornoLinhas.Length != 0) dtRetornoTitulos.Merge(drRetornoLinhas.CopyToDataTable());
                        }
                        else dtRetornoTitulos.Merge(drLinhas.CopyToDataTable());
                    }
                }
                // If this title added no rows, or no table exists at all, it is queued for the
                // occurrence lookup.
                if (dtRetornoTitulos == null || dtRetornoTitulos.Rows.Count == linhasAnteriores) titulosOcorrencia.Add(titulo);
            }

            if (titulosOcorrencia?.Count > 0)
            {
                // Occurrence rows carry the occurrence's NossoNumero under the NossoNumero column,
                // so the filter in the last pass finds them with the title's own NossoNumero.
                dtTitulos = RetornaTitulos(titulosOcorrencia, TipoPesquisaTitulos.TitulosOcorrencias);
                if (dtTitulos != null)
                {
                    // When the boleto lookup returned no table, the occurrence result provides the
                    // schema.
                    if (dtRetornoTitulos == null)  dtRetornoTitulos = dtTitulos.Clone();

                    foreach (DataRow dtRow in dtTitulos.Rows)
                    {
                        dtRetornoTitulos.ImportRow(dtRow);
                    }
                }
            }

            foreach (MV_Titulos titulo in titulos)
            {
                string
                dataTitulo = string.Empty,
                numeroAux = string.Empty,
                numeroAgrupamentoBoleto = string.Empty;
                // A title with no row keeps its own values, apart from the number and emission
                // date set after this block.
                if (dtRetornoTitulos?.Rows.Count > 0)
                {
                    DataRow[] drLinhas = dtRetornoTitulos.Select(AplicarFiltroTitulos(titulo.NossoNumero, titulo.IDTransacaoPix) ?? "");
                    if (drLinhas.Any())
                    {
                        // Only the first matching row is used, even when several match.
                        dataTitulo = drLinhas[0]["DataEmissao"].Date().ToString();
                        numeroAux = drLinhas[0]["NumeroSequencia"].ToString();
                        numeroAgrupamentoBoleto = drLinhas[0]["BoletoNumeroAgrupamento"].ToString();
                        // Values from the return take priority; database values only fill values
                        // that are zero or negative.
                        if (titulo.Valor <= 0) titulo.Valor = drLinhas[0]["Valor"].ToDecimal();
                        if (titulo.ValorRecebido <= 0) titulo.ValorRecebido = drLinhas[0]["ValorPago"].ToDecimal();
                        // Computed after the fills above. For ModoBank, a positive difference
                        // becomes Juros and anything else becomes Desconto, overwriting the
                        // return's discount. For example, Valor 100 with ValorRecebido 102.50
                        // gives Juros 2.50; ValorRecebido 97 gives Desconto 3; equal values give
                        // Desconto 0.
                        decimal tarifaRemuneracao = titulo.ValorRecebido - titulo.Valor;
                        if (titulo.Multa <= 0) titulo.Multa = drLinhas[0]["Multa"].ToDecimal();
                        if (_filtros.TipoDeIntermediadorPagamento == TipoDeIntermediadorPagamento.ModoBank)
                        {
                            if (tarifaRemuneracao > 0) titulo.Juros = tarifaRemuneracao;
                            else titulo.Desconto = tarifaRemuneracao * -1;
                        }
                        else if (titulo.Desconto <= 0) titulo.Desconto = drLinhas[0]["Desconto"].ToDecimal();
                        // Due and payment dates from the database replace the return's dates
                        // whenever the row holds a value.
                        if (drLinhas[0]["DataVencimento"] != null && drLinhas[0]["DataVencimento"] != DBNull.Value) titulo.DataVencimento = drLinhas[0]["DataVencimento"].Date();
                        if (drLinhas[0]["DataPagamento"] != null && drLinhas[0]["DataPagamento"] != DBNull.Value) titulo.DataPagamento = drLinhas[0]["DataPagamento"].Date();
                    }
                }
                // numeroAux has the form number-sequence built by the SQL, for example "123-4", or
                // "0-0" when both columns are null.
                if (string.IsNullOrWhiteSpace(titulo.Numero)) titulo.Numero = numeroAux;
                // DataEmissao is always reassigned, including from an empty string when no row
                // matched.
                titulo.DataEmissao = dataTitulo.Date();
                // For PulsarPay the number is always replaced: by the grouping number, or by
                // number-sequence when that is empty. This happens even when the return already
                // had a number, and leaves it empty when no row matched.
                if (_filtros.TipoDeIntermediadorPagamento == TipoDeIntermediadorPagamento.PulsarPay) titulo.Numero = !string.IsNullOrWhiteSpace(numeroAgrupamentoBoleto) ? numeroAgrupamentoBoleto : numeroAux;
            }
        }

        /// <summary>
        /// Runs one query per block of 100 titles and gathers the rows into one table. It returns
        /// null when no block had a non-blank NossoNumero. For example, 250 titles give blocks
        /// starting at 0, 100 and 200, so up to three queries.
        /// </summary>
        private DataTable RetornaTitulos(List<MV_Titulos> titulos, TipoPesquisaTitulos tipoPesquisaTitulos)
        {
            StringBuilder whereSql = new StringBuilder();
            DataTable dtTitulosLote;
            DataTable dtRetornoTitulos = null;
            List<MV_Titulos> titulosLote;

            for (int i = 0; i < titulos.Count; i += 100)
            {
                //Fiz esse filtro em duas etapas para poder pegar os 100 primeiros da lista e ai sim filtrar os que estão vazios nos 100 primeiros da lista, pois "titulos.Take(100).Where" os primeiros da lista podem estar vazios e não trazer titulos.
                titulosLote = titulos.Skip(i).Take(100).Where(x => !string.IsNullOrWhiteSpace(x.NossoNumero)).ToList();

                if (titulosLote.Count > 0)
                {
                    // The two API cases return only a marker and the stored NossoNumero. The other
                    // two cases return the receivable columns that AjustarDadosFinanceiroTitulos
                    // reads by name.
                    switch (tipoPesquisaTitulos)
                    {
                        case TipoPesquisaTitulos.TitulosAPIItau:
                        case TipoPesquisaTitulos.TitulosAPICaixa:
                            whereSql.Clear();
                            whereSql.AppendLine(" Select ");
                            whereSql.AppendLine("      1 as TituloBoletoAPI ");
                            whereSql.AppendLine("    , tit.NossoNumero ");
                            whereSql.AppendLine(" From TAB_FinanceiroTitulos tit ");
                            whereSql.AppendLine($" Where tit.CodBancos = {_filtros.TAB_Bancos.Cod} ");
                            whereSql.AppendLine("   And tit.BoletoGeradoAPI = 1 ");
                            // The per-title conditions are joined with OR, so one query covers the
                            // whole block.
                            whereSql.AppendLine("   And (" + string.Join(" OR " + Environment.NewLine, titulosLote.Select(x => "tit." + RetornaFiltroBoletoAPI(tipoPesquisaTitulos, x.NossoNumero)).ToList()) + ") ");
                            break;
                        case TipoPesquisaTitulos.TitulosBoletos:
                        case TipoPesquisaTitulos.TitulosOcorrencias:
                            whereSql.Clear();
                            whereSql.AppendLine(" Select tit.Cod, ");
                            whereSql.AppendLine("        cli.Descricao as Cliente, ");
                            whereSql.AppendLine("        tit.DataEmissao, ");
                            whereSql.AppendLine("        convert(varchar, isnull(tit.Numero, 0)) + '-' + convert(varchar, isnull(tit.Sequencia, 0)) as NumeroSequencia, ");
                            whereSql.AppendLine("        ISNULL(tit.Valor, 0) as Valor, ");
                            whereSql.AppendLine("        ISNULL(tit.ValorPago, 0) as ValorPago, ");
                            whereSql.AppendLine("        ISNULL(tit.Multa, 0) as Multa, ");
                            whereSql.AppendLine("        (ISNULL(tit.DescontoValorRenegociacao, 0) + ISNULL(tit.DescontoAntecipacao, 0) + ISNULL(tit.DescontoPontualidadeValor, 0)) as Desconto, ");
                            whereSql.AppendLine("        convert(date, tit.DataVencimento, 103) as DataVencimento, ");
                            whereSql.AppendLine("        convert(date, tit.DataPagamento, 103) as DataPagamento, ");
                            whereSql.AppendLine("        isnull(tit.BoletoNumeroAgrupamento, '') as BoletoNumeroAgrupamento, ");
                            whereSql.AppendLine("        tit.CodEmpresas, ");
                            whereSql.AppendLine("        tit.Numero, ");
                            whereSql.AppendLine("        tit.Sequencia, ");
                            // The boleto search matches the title's own NossoNumero. The
                            // occurrence search matches the occurrence's NossoNumero and returns
                            // it under the same column name.
                            if (tipoPesquisaTitulos == TipoPesquisaTitulos.TitulosBoletos) {
                                whereSql.AppendLine("        tit.NossoNumero ");
                                whereSql.AppendLine(" From TAB_FinanceiroTitulos tit ");
                                whereSql.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = tit.CodClientes ");
                                whereSql.AppendLine($" Where tit.CodBancos = {_filtros.TAB_Bancos.Cod} ");
                                whereSql.AppendLine(" And (" + string.Join(" OR " + Environment.NewLine, titulosLote.Select(x => AplicarFiltroTitulos(x.NossoNumero,x.IDTransacaoPix, "tit")).ToList()) + ") ");
                            }else {
                                whereSql.AppendLine("        oc.NossoNumero as NossoNumero ");
                                whereSql.AppendLine(" From TAB_FinanceiroTitulos tit ");
                                whereSql.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = tit.CodClientes  ");
                                whereSql.AppendLine(" Inner Join TAB_FinanceiroOcorrencias oc on oc.CodFinanceiroTitulos = tit.Cod ");
                                whereSql.AppendLine($" Where tit.CodBancos = {_filtros.TAB_Bancos.Cod} ");
                                whereSql.AppendLine(" And (" + string.Join(" OR " + Environment.NewLine, titulosLote.Select(x => AplicarFiltroTitulos(x.NossoNumero, x.IDTransacaoPix, "oc")).ToList()) + ") ");
                            }
                            
                            break;
                    }
                    dtTitulosLote = _db.GerarTabela(whereSql.ToString(), "tab");

                    // The first block's result fixes the schema; later blocks are imported into it
                    // row by row.
                    if (dtRetornoTitulos == null) dtRetornoTitulos = dtTitulosLote.Clone();

                    foreach (DataRow dtRow in dtTitulosLote.Rows)
                    {
                        dtRetornoTitulos.ImportRow(dtRow);
                    }
                }
            }

            return dtRetornoTitulos;
        }

        /// <summary>
        /// Given the table from the API lookup, returns the stored NossoNumero that matches the
        /// return's value, or empty when none matches. The first case drops the first three
        /// characters of the stored value before returning it.
        /// </summary>
        private string RetornaNossoNumeroBoletoAPI(TipoPesquisaTitulos tipoPesquisaTitulos, DataTable dtTitulos, string nossoNumero)
        {
            DataRow[] linhasSelecionadas;
            switch (tipoPesquisaTitulos){
                case TipoPesquisaTitulos.TitulosAPIItau:
                    linhasSelecionadas = dtTitulos.Select(RetornaFiltroBoletoAPI(tipoPesquisaTitulos, nossoNumero));
                    if (linhasSelecionadas.Any()) return TextoHelper.Substring(ConversorHelper.String(linhasSelecionadas.First().Field<string>("NossoNumero")), 3);
                    break;
                case TipoPesquisaTitulos.TitulosAPICaixa:
                    linhasSelecionadas = dtTitulos.Select(RetornaFiltroBoletoAPI(tipoPesquisaTitulos, nossoNumero));
                    if (linhasSelecionadas.Any()) return ConversorHelper.String(linhasSelecionadas.First().Field<string>("NossoNumero"));
                    break;
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds a prefix LIKE from part of the return's NossoNumero. The first case takes from
        /// index 3 with length Length-4, so 11 characters give the 7 starting at index 3. The
        /// second case drops only the last character, so "123456" gives LIKE '12345%'. Any other
        /// type gives an empty string.
        /// </summary>
        private string RetornaFiltroBoletoAPI(TipoPesquisaTitulos tipoPesquisaTitulos, string nossoNumero)
        {
            switch (tipoPesquisaTitulos) 
            { 
                case TipoPesquisaTitulos.TitulosAPIItau:
                    return "NossoNumero Like '"+ EscaparAspas(TextoHelper.Substring(nossoNumero, 3, nossoNumero.Length - 4)) + "%' ";
                case TipoPesquisaTitulos.TitulosAPICaixa:
                    return "NossoNumero Like '" + EscaparAspas(TextoHelper.Substring(nossoNumero, 0, nossoNumero.Length - 1)) + "%' ";
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds one title's match condition, used both in SQL (with an alias) and in
        /// DataTable.Select (without one). A numeroBanco of 0 means the bank in the filters.
        /// </summary>
        internal string AplicarFiltroTitulos(string nossoNumero, string idTransacaoPix, string alias = "", int numeroBanco = 0)
        {
            string collateBin = string.Empty;
            if (numeroBanco == 0) numeroBanco = _filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault();
            // The binary collation is added only when an alias is given, that is only to SQL text,
            // and only the first two return forms below include it.
            if (!string.IsNullOrWhiteSpace(alias))
            {
                alias += ".";
                collateBin = "COLLATE Latin1_General_BIN2";
            }

            switch (BancoHelper.PegaCodigoBancoEnumerado(numeroBanco))
            {
                case BancoHelper.NumeroBanco.PRIMAXIS:
                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                case (BancoHelper.NumeroBanco)184: //Caixa API
                    // These cases drop the last character and match by prefix. For example,
                    // "987654" becomes LIKE '98765%'.
                    return $" {alias}NossoNumero {collateBin} Like '"+ EscaparAspas(TextoHelper.Substring(nossoNumero, 0, nossoNumero.Length - 1)) + "%' ";
                case BancoHelper.NumeroBanco.BCODAYCOVAL:
                    // Matches the value anywhere inside the stored NossoNumero.
                    return $" {alias}NossoNumero {collateBin} Like '%" + EscaparAspas(nossoNumero) + "%' ";
                case BancoHelper.NumeroBanco.BANCOOB:
                    // For the two listed client codes the whole value is matched, with no
                    // wildcard. Otherwise the value from index 1 is used as a prefix, so "5123"
                    // gives LIKE '123%'.
                    if (_db.ConfGeral.CodigoCliente.GetValueOrDefault() == 29750 || _db.ConfGeral.CodigoCliente.GetValueOrDefault() == 25569)
                    {
                        return $" {alias}NossoNumero Like '" + EscaparAspas(nossoNumero) + "' ";
                    }
                    return $" {alias}NossoNumero Like '" + EscaparAspas(TextoHelper.Substring(nossoNumero, 1)) + "%' ";
                //nesse banco o nosso número pode variar do oficializado no aquivo, como acrescentar zeros a esquerda
                case BancoHelper.NumeroBanco.BCODOBRASIL:
                    // Matches either the value as given or the value left-padded with zeros to 20
                    // characters. For example, "12345" also tries fifteen zeros followed by 12345.
                    return $" ({alias}NossoNumero = '{EscaparAspas(nossoNumero)}' Or {alias}NossoNumero = '{EscaparAspas(nossoNumero.PadLeft(20, '0'))}') ";
                case BancoHelper.NumeroBanco.CRESOLCONFEDERACAO:
                    // For the listed client code the match is exact. Otherwise the stored value
                    // only has to end with the return's value.
                    if (_db.ConfGeral.CodigoCliente.GetValueOrDefault() == 132)
                    {
                        return $" {alias}NossoNumero = '" + EscaparAspas(nossoNumero) + "' ";
                    }
                    return $" {alias}NossoNumero Like '%" + EscaparAspas(nossoNumero) + "' ";
            }

            // For banks not listed above, ModoBank titles are matched by Pix transaction id and
            // all others by exact NossoNumero.
            if(_filtros.TipoDeIntermediadorPagamento == TipoDeIntermediadorPagamento.ModoBank)
            {
                return $" {alias}IDTransacaoPix = '" + EscaparAspas(idTransacaoPix) + "' ";
            }
            else
            {
                return $" {alias}NossoNumero = '" + EscaparAspas(nossoNumero) + "' ";
            }
        }

        /// <summary>
        /// Doubles single quotes so each value stays inside one quoted literal, for example a'b
        /// becomes a''b. Null input returns null.
        /// </summary>
        private static string EscaparAspas(string valor)
        {
            return valor?.Replace("'", "''");
        }

        /// <summary>
        /// Sets CodFinanceiroTitulos from the first matching row's Cod. Returns the titles it could
        /// not resolve: those with no table, no matching row, or a Cod of zero or less.
        /// </summary>
        private List<MV_Titulos> RecuperaFinanceiroTitulosTarifas(List<MV_Titulos> titulos, DataTable dtTitulos)
        {
            int codTitulos;
            List<MV_Titulos> titulosOcorrencia = new List<MV_Titulos>();
            foreach (MV_Titulos titulo in titulos)
            {
                if (dtTitulos?.Rows.Count > 0)
                {
                    DataRow[] drLinhas = dtTitulos.Select(AplicarFiltroTarifas(titulo, "") ?? "");
                    if (drLinhas.Any())
                    {
                        codTitulos = drLinhas.First().Field<int>("Cod").ToInt();
                        if (codTitulos > 0) titulo.CodFinanceiroTitulos = codTitulos; else titulosOcorrencia.Add(titulo);
                    }
                    else titulosOcorrencia.Add(titulo);
                }
                else titulosOcorrencia.Add(titulo);
            }

            return titulosOcorrencia;
        }

        /// <summary>
        /// Two passes: first by the titles' own NossoNumero, then through occurrences for the
        /// titles left unresolved.
        /// </summary>
        private void AjustarDadosTarifas(List<MV_Titulos> titulos)
        {
            DataTable dtTitulos;
            List<MV_Titulos> titulosOcorrencia;
            dtTitulos = RetornaTitulosTarifas(titulos, TipoPesquisaTitulos.TitulosBoletos);
            titulosOcorrencia = RecuperaFinanceiroTitulosTarifas(titulos, dtTitulos);

            if (titulosOcorrencia?.Count > 0)
            {
                dtTitulos = RetornaTitulosTarifas(titulosOcorrencia, TipoPesquisaTitulos.TitulosOcorrencias);
                // This pass walks the full list again against the occurrence rows, so titles
                // resolved in the first pass can have their code set again from those rows.
                RecuperaFinanceiroTitulosTarifas(titulos, dtTitulos);
            }
        }

        /// <summary>
        /// Uses the same batching of 100 as RetornaTitulos, but returns only Cod and a NossoNumero.
        /// It returns null when no block has a non-blank NossoNumero.
        /// </summary>
        private DataTable RetornaTitulosTarifas(List<MV_Titulos> titulos, TipoPesquisaTitulos tipoPesquisaTitulos)
        {
            StringBuilder whereSql = new StringBuilder();
            DataTable dtTitulosLote;
            DataTable dtRetornoTitulos = null;
            List<MV_Titulos> titulosLote;

            for (int i = 0; i < titulos.Count; i += 100)
            {
                //Fiz esse filtro em duas etapas para poder pegar os 100 primeiros da lista e ai sim filtrar os que estão vazios nos 100 primeiros da lista, pois "titulos.Take(100).Where" os primeiros da lista podem estar vazios e não trazer titulos.
                titulosLote = titulos.Skip(i).Take(100).Where(x => !string.IsNullOrWhiteSpace(x.NossoNumero)).ToList();

                if (titulosLote.Count > 0)
                {
                    whereSql.Clear();
                    whereSql.AppendLine(" Select ");
                    whereSql.AppendLine("      tit.Cod ");
                    switch (tipoPesquisaTitulos)
                    {
                        case TipoPesquisaTitulos.TitulosBoletos:
                            whereSql.AppendLine("    , tit.NossoNumero ");
                            whereSql.AppendLine(" From TAB_FinanceiroTitulos tit ");
                            whereSql.AppendLine($" Where tit.CodBancos = {_filtros.TAB_Bancos.Cod} ");
                            whereSql.AppendLine(" And (" + string.Join(" OR " + Environment.NewLine, titulosLote.Select(x => AplicarFiltroTarifas(x, "tit")).ToList()) + ") ");
                            break;
                        case TipoPesquisaTitulos.TitulosOcorrencias:
                            whereSql.AppendLine("    , oc.NossoNumero as NossoNumero ");
                            whereSql.AppendLine(" From TAB_FinanceiroTitulos tit ");
                            // With the left join, a title matches either through its own
                            // NossoNumero condition or through an occurrence whose NossoNumero
                            // equals the return's value exactly.
                            whereSql.AppendLine(" Left Join TAB_FinanceiroOcorrencias oc On oc.CodFinanceiroTitulos = tit.Cod ");
                            whereSql.AppendLine($" Where tit.CodBancos = {_filtros.TAB_Bancos.Cod} ");
                            whereSql.AppendLine(" And (" + string.Join(" OR " + Environment.NewLine, titulosLote.Select(x => "(" + AplicarFiltroTarifas(x, "tit") + " OR oc.NossoNumero ='" + EscaparAspas(x.NossoNumero) + "')").ToList()) + ") ");
                            break;
                    }
                    dtTitulosLote = _db.GerarTabela(whereSql.ToString(), "tab");

                    if (dtRetornoTitulos == null) dtRetornoTitulos = dtTitulosLote.Clone();

                    foreach (DataRow dtRow in dtTitulosLote.Rows)
                    {
                        dtRetornoTitulos.ImportRow(dtRow);
                    }
                }
            }

            return dtRetornoTitulos;
        }
        /// <summary>
        /// For the listed bank cases, drops the last character and uses a prefix LIKE, so "4567"
        /// gives LIKE '456%'. Any other bank matches exactly. No collation is added here.
        /// </summary>
        private string AplicarFiltroTarifas(MV_Titulos titulo, string alias = "")
        {
            if (!string.IsNullOrWhiteSpace(alias)) alias += ".";
            switch (BancoHelper.PegaCodigoBancoEnumerado(_filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault()))
            {
                case BancoHelper.NumeroBanco.BANCOOB:
                case (BancoHelper.NumeroBanco)174:
                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                case (BancoHelper.NumeroBanco)184: //Caixa API
                    return $" {alias}NossoNumero Like '" + EscaparAspas(TextoHelper.Substring(titulo.NossoNumero, 0, titulo.NossoNumero.Length - 1)) + "%' ";
                default:
                    return $" {alias}NossoNumero = '" + EscaparAspas(titulo.NossoNumero) + "' ";
            }
        }

        /// <summary>
        /// Returns the bank's general settlement codes when they are set. Otherwise returns the
        /// bank-specific field chosen by bank number, or an empty string for any number not listed.
        /// </summary>
        private string RetornaCodigosLiquidacao()
        {
            string codigosLiquidacao = _filtros.TAB_Bancos.CobrancaCodigoLiquidacao;

            // Several bank numbers share one field: 8, 33 and 353 share one, and 91 and 136 share
            // another.
            if (string.IsNullOrWhiteSpace(codigosLiquidacao))
            {
                switch (_filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault())
                {
                    case 1:
                        return _filtros.TAB_Bancos.BBCodigoLiquidacao;
                    case 4:
                        return _filtros.TAB_Bancos.BancoNordesteCodigoLiquidacao;
                    case 8:
                    case 33:
                    case 353:
                        return _filtros.TAB_Bancos.SantanderCodigoLiquidacao;
                    case 41:
                        return _filtros.TAB_Bancos.BanrisulCodigoLiquidacao;
                    case 85:
                        return _filtros.TAB_Bancos.AilosCodigoLiquidacao;
                    case 91:
                    case 136:
                        return _filtros.TAB_Bancos.UnicredCodigoLiquidacao;
                    case 104:
                        return _filtros.TAB_Bancos.CaixaCodigoLiquidacao;
                    case 133:
                        return _filtros.TAB_Bancos.CresolCodigoLiquidacao;
                    case 218:
                        return _filtros.TAB_Bancos.BS2CodigoLiquidacao;
                    case 237:
                        return _filtros.TAB_Bancos.BradescoCodigoLiquidacao;
                    case 246:
                        return _filtros.TAB_Bancos.ABCBrasilCodigoLiquidacao;
                    case 274:
                        return _filtros.TAB_Bancos.BMPCodigoLiquidacao;
                    case 329:
                        return _filtros.TAB_Bancos.QICodigoLiquidacao;
                    case 341:
                        return _filtros.TAB_Bancos.ItauCodigoLiquidacao;
                    case 336:
                        return _filtros.TAB_Bancos.C6BankCodigoLiquidacao;
                    case 399:
                        return _filtros.TAB_Bancos.HSBCCodigoLiquidacao;
                    case 422:
                        return _filtros.TAB_Bancos.SafraCodigoLiquidacao;
                    case 604:
                        return _filtros.TAB_Bancos.BIBCodigoLiquidacao;
                    case 637:
                        return _filtros.TAB_Bancos.SofisaCodigoLiquidacao;
                    case 643:
                        return _filtros.TAB_Bancos.PineCodigoLiquidacao;
                    case 655:
                        return _filtros.TAB_Bancos.VotorantimCodigoLiquidacao;
                    case 707:
                        return _filtros.TAB_Bancos.DayCovalCodigoLiquidacao;
                    case 745:
                        return _filtros.TAB_Bancos.CitiBankCodigoLiquidacao;
                    case 748:
                        return _filtros.TAB_Bancos.SicrediCodigoLiquidacao;
                    case 756:
                        return _filtros.TAB_Bancos.SicoobCodigoLiquidacao;
                    default:
                        return string.Empty;
                }
            }
            return codigosLiquidacao;
        }
    }
}
