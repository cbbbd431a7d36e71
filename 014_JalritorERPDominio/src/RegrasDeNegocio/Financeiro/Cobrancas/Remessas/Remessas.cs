/*
 * Builds a bank collection remittance file from receivable titles stored in the database.
 * GerarRemessa drives the flow. RetornaBoletos turns each title row, or each group of titles
 * sharing a grouping number, into an MV_Boleto with amounts, payer, guarantor and discount data.
 * RetornaBoletoBase fills one template boleto with the issuer and bank account settings chosen by
 * bank number. CarregarCobrancaRemessaBoletos copies those settings onto every boleto, and the
 * boleto library renders the file. The title and company tables are cached in fields and loaded by
 * query on first use unless supplied through asTitulos and asEmpresa; RetornaFiltrosSQL supplies
 * the filter clauses that the title and group-total queries share.
 */
using Evvavex.Util;
using Jalritor.Boleto;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas
{
    /// <summary>
    /// Holds one remittance run. The filter settings, the database context and the two cached
    /// tables live as long as the instance, so a second GerarRemessa call on the same object reuses
    /// the titles and company rows already loaded instead of querying again. The fluent asEmpresa
    /// and asTitulos setters return the same instance, so a caller can chain them between
    /// construction and GerarRemessa.
    /// </summary>
    public class Remessas
    {
        /// <summary>
        /// Database context used by every query in this class through GerarTabela. It is either the
        /// one passed to the constructor, shared with the caller, or one this class created itself.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Filter settings read throughout the class. They shape the SQL WHERE clauses, pick the
        /// wallet that selects the Convenio, and set the file type and write flags in GerarRemessa.
        /// They are stored as given without a null check, so every member that reads them expects a
        /// non-null value.
        /// </summary>
        private MV_Filtros _filtros;
        /// <summary>
        /// Company row cache. RetornaBoletoBase loads it through RetornaEmpresa only while it is
        /// still null. The bank cases read its first row when the bank record has no usable cedente
        /// description, and one case reads its Endereco in both branches. A supplied table
        /// therefore needs at least one row with RazaoSocial, CNPJ and, for some banks, Endereco
        /// columns.
        /// </summary>
        private System.Data.DataTable _dtEmpresa;
        /// <summary>
        /// Title rows cache. RetornaBoletos fills it through RetornaTitulos only while it is still
        /// null. A supplied table must carry every column name RetornaBoletos reads, such as
        /// Numero, Seq, Valor, ValorOriginalTitulo, BoletoNumeroAgrupamento and the note columns,
        /// because each lookup goes by column name.
        /// </summary>
        private System.Data.DataTable _dtTitulos;

        /// <summary>
        /// When no context is passed, a new DataBaseEntities is created and owned by this object.
        /// Passing one makes the queries here run on the caller's context. The filters argument is
        /// kept as is.
        /// </summary>
        public Remessas(MV_Filtros filtros, DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _filtros = filtros;
        }

        /// <summary>
        /// Supplies a prebuilt company table, so RetornaBoletoBase skips RetornaEmpresa and with it
        /// the CNPJ check that can throw there. It only has an effect when called before
        /// GerarRemessa. It returns this instance for chaining.
        /// </summary>
        public Remessas asEmpresa(System.Data.DataTable dtEmpresa)
        {
            _dtEmpresa = dtEmpresa;
            return this;
        }

        /// <summary>
        /// Supplies a prebuilt title table, so RetornaBoletos skips RetornaTitulos and its SQL
        /// filters. The rows are used exactly as given, and any filtering by company, bank, wallet
        /// or dates is then up to the caller. Grouped rows still query their totals with the shared
        /// filters. It returns this instance for chaining.
        /// </summary>
        public Remessas asTitulos(System.Data.DataTable dtTitulos)
        {
            _dtTitulos = dtTitulos;
            return this;
        }

        /// <summary>
        /// Produces the remittance file for one bank record and returns it with the data the caller
        /// needs afterwards. The bank record drives the boleto layout settings and, through
        /// BancoVinculado, how document numbers are written. Any exception from the queries, from
        /// RetornaEmpresa or from the library's Gerar passes straight to the caller.
        /// </summary>
        public Jalritor.Boleto.Entidades.MV_Arquivo GerarRemessa(TAB_Bancos tabBancos)
        {
            // Titles become boletos before the bank template is built. The two steps are
            // independent except that each may fill its own cache field; the merge below needs
            // both results.
            List<MV_Boleto> boletos = RetornaBoletos(tabBancos);
            MV_Boleto boletoBase = RetornaBoletoBase(tabBancos);

            // Bank, issuer and account settings from the template are copied into each boleto
            // after the per-title data has been set, so the template value wins for every field
            // the copy step covers.
            CarregarCobrancaRemessaBoletos(boletos, boletoBase);

            // Remittance settings. The file sequence comes straight from the filters, while the
            // intermediary sequence is the bank record's stored value plus one, so a stored 41
            // yields 42. EnviarRemessaIntegracao switches on accent removal and produces a TXT
            // file instead of CNAB. RotinasAutomaticas turns off GravarArquivo. Layout comes from
            // the template's LayoutCNAB.
            MV_RemessaBoleto remessa = new MV_RemessaBoleto
            {
                Boletos = boletos,
                Layout = boletoBase.LayoutCNAB,
                SequenciaArquivo = _filtros.SequenciaArquivo,
                SequencialCobrancaFinnet = ConversorHelper.Int(tabBancos.IntermediadorPagamentoSequencialCobranca) + 1,
                RemoverAcentosArquivo = _filtros.EnviarRemessaIntegracao,
                GravarArquivo = !_filtros.RotinasAutomaticas,
                TipoArquivo = _filtros.EnviarRemessaIntegracao ? Jalritor.Boleto.TipoArquivo.TXT : Jalritor.Boleto.TipoArquivo.CNAB
            };

            // The boleto library's Remessa.Gerar builds the file content, name and location from
            // the prepared boletos and layout.
            MV_Arquivo arquivo = new Jalritor.Boleto.Cobranca.Remessa.Remessa().Gerar(remessa);

            // A new result object is built rather than returning the library's one, so it can also
            // carry CampoBancoAtualizarSequencial. That is the bank column name RetornaBoletoBase
            // chose for the file sequence. The result also holds the template Layout and the same
            // boleto list that went into the file.
            return new MV_Arquivo
            {
                Conteudo = arquivo.Conteudo,
                Diretorio = arquivo.Diretorio,
                Extensao = arquivo.Extensao,
                Nome = arquivo.Nome,
                CampoBancoAtualizarSequencial = boletoBase.CampoBancoSequenciaArquivo,
                Layout = boletoBase.Layout,
                Boletos = boletos
            };
        }

        /// <summary>
        /// Builds one boleto for each title row without a grouping number and one boleto for each
        /// distinct grouping number. A group's amount is the total read from the database.
        /// Per-title fields come from the row. Discounts are recomputed through
        /// FuncoesDesconto.CalculaDesconto with the bank's default discount data from
        /// PesquisarBancos. Bank and issuer fields are left for CarregarCobrancaRemessaBoletos. An
        /// empty title table gives an empty list.
        /// </summary>
        private List<MV_Boleto> RetornaBoletos(TAB_Bancos tabBancos)
        {
            List<MV_Boleto> boletos = new List<MV_Boleto>();
            MV_Boleto boleto;
            // Grouping numbers already turned into a boleto. A later row carrying one of them is
            // skipped, so each group yields a single boleto however many of its titles are in the
            // table and wherever they sit.
            List<string> boletosAgrupados = new List<string>();
            // Group totals from the last group query. Each new group overwrites them or resets
            // them to zero, and they are read only inside the grouped branch.
            decimal totalAgrupamento = 0;
            decimal totalAbatimentoAgrupamento = 0;
            bool continuar = false;

            // Titles are loaded lazily. The bank's HabilitarDownloadXmlNFe flag decides whether
            // the note columns come from TAB_Notas or as fixed placeholders.
            if (_dtTitulos == null)
                _dtTitulos = RetornaTitulos(ConversorHelper.Bool(tabBancos.HabilitarDownloadXmlNFe));

            // Each row is processed on its own, except that rows sharing a grouping number
            // collapse into the boleto built for the first of them.
            for (int i = 0; i <= _dtTitulos.Rows.Count - 1; i++)
            {
                boleto = new MV_Boleto();

                boleto.DataDocumento = ConversorHelper.Date(_dtTitulos.Rows[i]["DataEmissao"]);

                // The document number format depends on the bank record's BancoVinculado. It is
                // read here from tabBancos because the boletos do not get it until
                // CarregarCobrancaRemessaBoletos. For 6 or 11, Numero 1234 and Seq 5 give
                // 1234/005. Otherwise company 3, Numero 1234 and Seq 5 give 03123405, with company
                // and sequence padded to at least two digits. Grouped boletos replace this number
                // with the grouping number further down.
                if (tabBancos.BancoVinculado == 6 || tabBancos.BancoVinculado == 11)
                    boleto.NumeroDocumento = string.Format("{0}/{1:000}", _dtTitulos.Rows[i]["Numero"], ConversorHelper.Int(_dtTitulos.Rows[i]["Seq"]));
                else
                    boleto.NumeroDocumento = string.Format("{0:00}{1}{2:00}", ConversorHelper.Int(_dtTitulos.Rows[i]["CodEmpresas"]), _dtTitulos.Rows[i]["Numero"], ConversorHelper.Int(_dtTitulos.Rows[i]["Seq"]));

                boleto.EspecieDocumento = "DM";
                boleto.DataProcessamento = Evvavex.Util.FormatHelper.Data(Evvavex.Util.FormatHelper.FormatData.DiaMesAno);
                boleto.DataVencimento = ConversorHelper.Date(_dtTitulos.Rows[i]["DataVencimento"]);
                boleto.NossoNumero = ConversorHelper.String(_dtTitulos.Rows[i]["NossoNumero"]);
                boleto.Valor = ConversorHelper.Decimal(_dtTitulos.Rows[i]["Valor"]);
                // Accents are stripped from the payer's name, address, district and city here,
                // whatever EnviarRemessaIntegracao says. CEP, state and document numbers are
                // copied as read.
                boleto.Cli_NomeRazaoSocial = Evvavex.Util.TextoHelper.RemoveAcentos(ConversorHelper.String(_dtTitulos.Rows[i]["NomeCliente"]));
                boleto.Cli_Endereco = Evvavex.Util.TextoHelper.RemoveAcentos(ConversorHelper.String(_dtTitulos.Rows[i]["EnderecoCliente"]));
                boleto.Cli_Bairro = Evvavex.Util.TextoHelper.RemoveAcentos(ConversorHelper.String(_dtTitulos.Rows[i]["BairroCliente"]));
                boleto.Cli_CEP = ConversorHelper.String(_dtTitulos.Rows[i]["CEPCliente"]);
                boleto.Cli_Cidade = Evvavex.Util.TextoHelper.RemoveAcentos(ConversorHelper.String(_dtTitulos.Rows[i]["CidadeCliente"]));
                boleto.Cli_Estado = ConversorHelper.String(_dtTitulos.Rows[i]["EstadoCliente"]);
                // CPF wins when it is not blank. Otherwise CNPJ is used, which may itself be
                // empty.
                boleto.Cli_CPFCNPJ = !string.IsNullOrWhiteSpace(ConversorHelper.String(_dtTitulos.Rows[i]["CPF"])) ? ConversorHelper.String(_dtTitulos.Rows[i]["CPF"]) : ConversorHelper.String(_dtTitulos.Rows[i]["CNPJ"]);

                // Only the exact value C marks the title as registered. Any other value, including
                // empty, gives false.
                if (ConversorHelper.String(_dtTitulos.Rows[i]["Registro"]) == "C")
                    boleto.Registro = true;
                else
                    boleto.Registro = false;

                // Protest is on only when the column converts to 1. The query turns a null column
                // into 0.
                if (ConversorHelper.Int(_dtTitulos.Rows[i]["Protesto"]) == 1)
                    boleto.Protesto = true;
                else
                    boleto.Protesto = false;

                boleto.Multa = ConversorHelper.Decimal(_dtTitulos.Rows[i]["Multa"]);
                boleto.JurosMora = ConversorHelper.Decimal(_dtTitulos.Rows[i]["JurosMora"]);
                // Emitente 2 means Emitente.Banco and any other value means Emitente.Cedente.
                // RetornaTitulos turns a null boleto column into 2, so untagged titles count as
                // bank-issued.
                boleto.Emitente = ConversorHelper.Int(_dtTitulos.Rows[i]["Emitente"]) == 2 ? Emitente.Banco : Emitente.Cedente;
                boleto.ValorAbatimento = ConversorHelper.Decimal(_dtTitulos.Rows[i]["BoletoAbatimento"]);
                // The note fields hold real values only when RetornaTitulos ran with
                // HabilitarDownloadXmlNFe. Otherwise they carry the empty-string and zero
                // placeholders that query selects.
                boleto.NFeID = ConversorHelper.String(_dtTitulos.Rows[i]["NFeID"]);
                boleto.DataEmissaoNota = ConversorHelper.Date(_dtTitulos.Rows[i]["DataEmissaoNota"]);
                boleto.NumeroNota = ConversorHelper.Int(_dtTitulos.Rows[i]["NumeroNota"]);
                boleto.ValorContabilNota = ConversorHelper.Decimal(_dtTitulos.Rows[i]["ValorContabilNota"]);
                boleto.Modelo = ConversorHelper.String(_dtTitulos.Rows[i]["Modelo"]);

                // A guarantor is looked up only when the title names one with a positive code. The
                // code is converted to int before it is written into the SQL text.
                if (ConversorHelper.Int(_dtTitulos.Rows[i]["CodClientesAvalista"]) > 0)
                {
                    StringBuilder sqlAvalista = new StringBuilder();
                    // The guarantor document is CPF when TipoPessoa is 0 and CNPJ for any other
                    // value. The address parts are joined with single spaces in SQL.
                    sqlAvalista.AppendLine(" Select (Case cli.TipoPessoa When 0 Then cli.CPF else cli.CNPJ End) as CPFCNPJ, ");
                    sqlAvalista.AppendLine(" cli.Descricao, ");
                    sqlAvalista.AppendLine(" cli.Endereco + ' ' + cli.EnderecoNumero + ' ' + cli.EnderecoComplemento as Endereco, ");
                    sqlAvalista.AppendLine(" cli.CEP, ");
                    sqlAvalista.AppendLine(" cid.Descricao as Cidade, ");
                    sqlAvalista.AppendLine(" cid.Estado ");
                    sqlAvalista.AppendLine(" From TAB_Clientes cli ");
                    sqlAvalista.AppendLine(" INNER JOIN TAB_Cidades cid on cid.Cod = cli.CodCidades ");
                    sqlAvalista.AppendLine($" Where cli.Cod = {ConversorHelper.Int(_dtTitulos.Rows[i]["CodClientesAvalista"])} ");

                    System.Data.DataTable dtAvalista = _db.GerarTabela(sqlAvalista.ToString(), "tab");

                    // If the guarantor code matches no client, or the client's city is missing
                    // from TAB_Cidades because of the inner join, no row returns and the guarantor
                    // fields stay unset. Unlike the payer fields, these values keep their accents.
                    if (dtAvalista.Rows.Count > 0)
                    {
                        boleto.Aval_NomeRazaoSocial = ConversorHelper.String(dtAvalista.Rows[0]["Descricao"]);
                        boleto.Aval_CPFCNPJ = ConversorHelper.String(dtAvalista.Rows[0]["CPFCNPJ"]);
                        boleto.Aval_Endereco = ConversorHelper.String(dtAvalista.Rows[0]["Endereco"]);
                        boleto.Aval_CEP = ConversorHelper.String(dtAvalista.Rows[0]["CEP"]);
                        boleto.Aval_Cidade = ConversorHelper.String(dtAvalista.Rows[0]["Cidade"]);
                        boleto.Aval_Estado = ConversorHelper.String(dtAvalista.Rows[0]["Estado"]);
                    }
                }

                // The bank's default discount data is fetched once per row, before the group
                // check, so rows skipped later as repeats of a group also fetch it.
                MV_DadosBanco dadosBanco = new PesquisarBancos(_db).PegaDadosBanco(tabBancos);
                ParametrosCalculaDesconto parametrosCalculaDesconto = new ParametrosCalculaDesconto();
                FuncoesDesconto funcoesDesconto = new FuncoesDesconto();

                // continuar must be reset for each row. It carries the result of the repeat-group
                // search below to the continue that skips the row.
                continuar = false;
                // An empty grouping number, which the query gives for titles with none, means the
                // title stands alone.
                string boletoNumeroAgrupamento = ConversorHelper.String(_dtTitulos.Rows[i]["BoletoNumeroAgrupamento"]);

                // Ungrouped title: the row's own discount fields seed the calculation.
                // DescontoPontualidadeValor is scaled down when Valor, the open amount, is below
                // ValorOriginalTitulo.
                if (string.IsNullOrWhiteSpace(boletoNumeroAgrupamento))
                {
                    boleto.DescontoPontualidadePercentual = ConversorHelper.Decimal(_dtTitulos.Rows[i]["DescontoPontualidadePercentual"]);
                    boleto.DescontoAntecipacao = ConversorHelper.Decimal(_dtTitulos.Rows[i]["DescontoAntecipacao"]);

                    if (ConversorHelper.Decimal(_dtTitulos.Rows[i]["DescontoPontualidadeValor"]) > 0)
                    {
                        if (ConversorHelper.Decimal(_dtTitulos.Rows[i]["ValorOriginalTitulo"]) > ConversorHelper.Decimal(_dtTitulos.Rows[i]["Valor"]))
                        {
                            // Scales the discount to the open share of the title. Valor 80 against
                            // ValorOriginalTitulo 100 gives prop 80, and a discount of 10 then
                            // becomes 10 * 80 / 100 = 8. When Valor is not below the original, for
                            // instance because fees raise it, the full discount is kept.
                            decimal prop = ConversorHelper.Decimal(_dtTitulos.Rows[i]["Valor"]) * 100 / ConversorHelper.Decimal(_dtTitulos.Rows[i]["ValorOriginalTitulo"]);
                            prop = ConversorHelper.Decimal(_dtTitulos.Rows[i]["DescontoPontualidadeValor"]) * prop / 100;

                            boleto.DescontoPontualidadeValor = prop;
                        }
                        else
                            boleto.DescontoPontualidadeValor = ConversorHelper.Decimal(_dtTitulos.Rows[i]["DescontoPontualidadeValor"]);
                    }
                    else
                        boleto.DescontoPontualidadeValor = 0;

                    // Parameters for the library's discount calculation: the title's discounts,
                    // the open value and the bank defaults from dadosBanco. A null NumeroBanco
                    // becomes 0 before the enum lookup.
                    parametrosCalculaDesconto = new ParametrosCalculaDesconto
                    {
                        CodigoBanco = BancoHelper.PegaCodigoBancoEnumerado(tabBancos.NumeroBanco.GetValueOrDefault()),
                        ValorBoleto = ConversorHelper.Decimal(_dtTitulos.Rows[i]["Valor"]),
                        DescontoPontualidadePercentual = boleto.DescontoPontualidadePercentual,
                        DescontoPontualidadeValor = boleto.DescontoPontualidadeValor,
                        DescontoAntecipacao = boleto.DescontoAntecipacao,
                        DescontoBanco = dadosBanco.PercentualDesconto,
                        CodigoDescontoBanco = dadosBanco.CodigoDesconto,
                        Layout = dadosBanco.Layout,
                        TipoDescontoPadrao = dadosBanco.TipoDescontoPadrao
                    };

                    // The calculated result replaces all three discount fields set above and adds
                    // the message and code. The values read from the row serve only as inputs.
                    RetornoCalculaDesconto retornoCalculaDesconto = funcoesDesconto.CalculaDesconto(parametrosCalculaDesconto);

                    boleto.DescontoAntecipacao = retornoCalculaDesconto.DescontoAntecipacao;
                    boleto.DescontoPontualidadePercentual = retornoCalculaDesconto.DescontoPontualidadePercentual;
                    boleto.DescontoPontualidadeValor = retornoCalculaDesconto.DescontoPontualidadeValor;
                    boleto.MensagemDesconto = retornoCalculaDesconto.MensagemDesconto;
                    boleto.CodigoDesconto = retornoCalculaDesconto.CodigoDesconto;
                }
                else
                {
                    // Linear search of the groups already handled. A match sets continuar and ends
                    // the search.
                    for (int j = 0; j <= boletosAgrupados.Count - 1; j++)
                    {
                        if (boletosAgrupados[j] == boletoNumeroAgrupamento)
                        {
                            continuar = true;
                            break;
                        }
                    }

                    // A repeat of a handled group skips the rest of the body, including
                    // boletos.Add, so the boleto built so far for this row is dropped.
                    if (continuar)
                        continue;

                    // Group total is the open value of every title carrying this grouping number,
                    // computed like the Valor column in RetornaTitulos: value plus bank fee plus
                    // additional value minus amount paid, with nulls as 0. The rebates are summed
                    // as well. Titles of 100 and 50, with 10 paid on the second, give 140.
                    StringBuilder sqlAgrupamento = new StringBuilder();
                    sqlAgrupamento.AppendLine(" SELECT sum(valor + isnull(tit.TaxaBancaria,0) + isnull(tit.ValorAdicional,0) - isnull(valorpago,0))  as Total, ");
                    sqlAgrupamento.AppendLine("   Sum(isnull(tit.BoletoAbatimento,0)) as TotalAbatimento ");
                    sqlAgrupamento.AppendLine(" FROM TAB_FinanceiroTitulos tit ");
                    sqlAgrupamento.AppendLine(" LEFT OUTER JOIN TAB_Notas nt on tit.CodNotas = nt.Cod ");
                    // Single quotes in the grouping number are doubled before it goes into the SQL
                    // literal. The sum covers every title with this number that passes
                    // RetornaFiltrosSQL, not only those in the title table or in CodigosBoletos,
                    // and without the FormaPagamento condition of RetornaTitulos.
                    sqlAgrupamento.AppendLine(" WHERE isnull(tit.BoletoNumeroAgrupamento,'') = '" + boletoNumeroAgrupamento.Replace("'", "''") + "' ");

                    // The shared filters begin with and, so they append to the WHERE above.
                    // TAB_Notas is joined as nt because the transporter filter refers to that
                    // alias.
                    string retorno = RetornaFiltrosSQL();

                    if (!string.IsNullOrWhiteSpace(retorno))
                        sqlAgrupamento.AppendLine(retorno);

                    System.Data.DataTable dtAgrupamento = _db.GerarTabela(sqlAgrupamento.ToString(), "tab");

                    // If no row returns, the else branch resets both totals to zero so values from
                    // an earlier group do not carry over.
                    if (dtAgrupamento.Rows.Count > 0)
                    {
                        totalAgrupamento = ConversorHelper.Decimal(dtAgrupamento.Rows[0]["Total"]);
                        totalAbatimentoAgrupamento = ConversorHelper.Decimal(dtAgrupamento.Rows[0]["TotalAbatimento"]);
                    }
                    else
                    {
                        totalAgrupamento = 0;
                        totalAbatimentoAgrupamento = 0;
                    }

                    // The group is recorded only after its total is read, so a later row with the
                    // same number hits the skip above.
                    boletosAgrupados.Add(boletoNumeroAgrupamento);

                    // The boleto stands for the whole group. Amount and rebate are the group sums,
                    // and the document number becomes the grouping number itself, replacing the
                    // one built from the first row.
                    boleto.Valor = totalAgrupamento;
                    boleto.ValorAbatimento = totalAbatimentoAgrupamento;
                    boleto.NumeroDocumento = boletoNumeroAgrupamento;

                    // No per-title discounts are passed for a group, so those inputs keep their
                    // defaults. The result rests on the group total and the bank's discount
                    // defaults.
                    parametrosCalculaDesconto = new ParametrosCalculaDesconto
                    {
                        CodigoBanco = BancoHelper.PegaCodigoBancoEnumerado(tabBancos.NumeroBanco.GetValueOrDefault()),
                        ValorBoleto = totalAgrupamento,
                        DescontoBanco = dadosBanco.PercentualDesconto,
                        CodigoDescontoBanco = dadosBanco.CodigoDesconto,
                        Layout = dadosBanco.Layout,
                        TipoDescontoPadrao = dadosBanco.TipoDescontoPadrao
                    };

                    RetornoCalculaDesconto retornoCalculaDesconto = funcoesDesconto.CalculaDesconto(parametrosCalculaDesconto);

                    boleto.DescontoAntecipacao = retornoCalculaDesconto.DescontoAntecipacao;
                    boleto.DescontoPontualidadePercentual = retornoCalculaDesconto.DescontoPontualidadePercentual;
                    boleto.DescontoPontualidadeValor = retornoCalculaDesconto.DescontoPontualidadeValor;
                    boleto.MensagemDesconto = retornoCalculaDesconto.MensagemDesconto;
                    boleto.CodigoDesconto = retornoCalculaDesconto.CodigoDesconto;
                }

                // Both branches end here. The intermediary naming fields from the bank data are
                // set on every boleto that is kept.
                boleto.IntermediadorContaCedenteNomenclatura = dadosBanco.IntermediadorContaCedenteNomenclatura;
                boleto.IntermediadorNumeroBancoNomenclatura = dadosBanco.IntermediadorNumeroBancoNomenclatura;

                boletos.Add(boleto);
            }

            return boletos;
        }

        /// <summary>
        /// Builds one template boleto holding the issuer identity and the account, wallet, protest,
        /// interest and layout settings for the bank number of tabBancos. Most cases follow one
        /// pattern: issuer from the bank's cedente description or from the company row, then the
        /// common account fields, then either PopularDadosGenericos when CobrancaUsaCamposGenericos
        /// is set or the bank's own prefixed columns, and often a fixed layout. A bank number
        /// matching no case returns a template with only CampoBancoSequenciaArquivo set.
        /// </summary>
        private MV_Boleto RetornaBoletoBase(TAB_Bancos tabBancos)
        {
            bool camposGenericos = ConversorHelper.Bool(tabBancos.CobrancaUsaCamposGenericos);
            int numeroBanco = ConversorHelper.Int((object)tabBancos.NumeroBanco);
            MV_Boleto boleto = new MV_Boleto();

            // The company row is loaded before the switch for every bank, even when the chosen
            // case ends up using the cedente description. RetornaEmpresa's CNPJ check can
            // therefore throw in any run that has no supplied company table.
            if (_dtEmpresa == null)
                _dtEmpresa = RetornaEmpresa(tabBancos.CNPJCedente);

            // Default sequence column name. It stays when the generic fields are used and in the
            // generic-only cases; each bank-specific branch replaces it with its own column name.
            // GerarRemessa returns it as CampoBancoAtualizarSequencial.
            boleto.CampoBancoSequenciaArquivo = "CobrancaSequenciaArquivo";

            // Switch on the numeric bank code. Several codes share a case, and a code with no case
            // leaves the template nearly empty.
            switch (numeroBanco)
            {
                //SICREDI
                case 748:
                    // This case and the next treat a null, empty or whitespace description as
                    // missing and fall back to the company row. The later cases compare only
                    // against the empty string.
                    if (!string.IsNullOrWhiteSpace(tabBancos.DescricaoCedente))
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    // Generic path: PopularDadosGenericos fills the shared Cobranca-prefixed
                    // columns, including Layout. The else path reads this bank's own columns and
                    // names its own sequence column.
                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.SicrediAceite;
                        boleto.CodigoCedente = tabBancos.SicrediCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.SicrediCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.SicrediCodigoProtesto);
                        boleto.CodigoNegativacao = ConversorHelper.Int(tabBancos.SicrediCodigoNegativacao);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.SicrediNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SicrediValorJurosMoraDia);
                        boleto.Layout = tabBancos.SicrediLayout;
                        boleto.CampoBancoSequenciaArquivo = "SicrediSequenciaArquivo";
                    }
                    break;

                //BRASIL
                case 1:
                    if (!string.IsNullOrWhiteSpace(tabBancos.DescricaoCedente))
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    // BancoVinculado is copied only in some cases. Elsewhere the template keeps
                    // its default, and CarregarCobrancaRemessaBoletos copies that default to every
                    // boleto.
                    boleto.BancoVinculado = ConversorHelper.Int(tabBancos.BancoVinculado);

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.BBAceite;
                        boleto.CodigoCedente = tabBancos.BBCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.BBCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.BBCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BBNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BBValorJurosMoraDia);
                        boleto.Layout = tabBancos.BBLayout;
                        boleto.CodigoCarteira = ConversorHelper.Int(tabBancos.CodTipoCarteiraBB);
                        boleto.Carteira = tabBancos.BBCarteira;
                        boleto.Convenio = tabBancos.BBConvenio;
                        boleto.CampoBancoSequenciaArquivo = "BBSequenciaArquivo";
                    }


                    // Convenio may hold several values separated by semicolons, paired by position
                    // with the semicolon list in Carteira, and the one paired with the filter's
                    // wallet is chosen. With Convenio 111;222, Carteira 17;18 and filter wallet
                    // 18, Convenio becomes 222. With several values and no matching wallet,
                    // Convenio stays empty. A single value is used as is.
                    List<string> convenios = boleto.Convenio.Split(new char[] { ';' }).ToList();
                    boleto.Convenio = string.Empty;

                    if (convenios.Count > 1)
                    {
                        List<string> carteiras = boleto.Carteira.Split(new char[] { ';' }).ToList();

                        for (int i = 0; i <= carteiras.Count - 1; i++)
                        {
                            if (carteiras[i] == _filtros.Carteira)
                            {
                                boleto.Convenio = convenios[i];
                                break;
                            }
                        }
                    }
                    else
                        boleto.Convenio = convenios[0];

                    // A wallet given in the filters replaces the configured one, after it has been
                    // used to pick the Convenio. The same override follows in several cases below.
                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;
                    break;

                //VOTORANTIM
                case 655:
                    // From here on a description is used unless it is exactly empty, so a null
                    // description counts as present.
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.VotorantimAceite;
                        boleto.CodigoCedente = tabBancos.VotorantimCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.VotorantimCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.VotorantimCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.VotorantimNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.VotorantimValorJurosMoraDia);
                        boleto.Carteira = tabBancos.VotorantimCarteira;
                        boleto.Convenio = tabBancos.VotorantimConvenio;
                        boleto.CampoBancoSequenciaArquivo = "VotorantimSequenciaArquivo";
                    }

                    // The same semicolon pairing of convenios and wallets as in the previous case,
                    // reading this bank's columns or the generic ones.
                    List<string> conveniosVotorantim = boleto.Convenio.Split(new char[] { ';' }).ToList();
                    boleto.Convenio = string.Empty;

                    if (conveniosVotorantim.Count > 1)
                    {
                        List<string> carteirasVotorantim = boleto.Carteira.Split(new char[] { ';' }).ToList();

                        for (int i = 0; i <= carteirasVotorantim.Count - 1; i++)
                        {
                            if (carteirasVotorantim[i] == _filtros.Carteira)
                            {
                                boleto.Convenio = conveniosVotorantim[i];
                                break;
                            }
                        }
                    }
                    else
                        boleto.Convenio = conveniosVotorantim[0];

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;

                    // The layout is fixed to 400 after the branch, so a Layout set by
                    // PopularDadosGenericos is overwritten here.
                    boleto.Layout = "400";
                    break;

                //ITAU
                case 341:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    // MensagemBanco is taken from the bank record's Texto in this case and in two
                    // other cases. CarregarCobrancaRemessaBoletos copies it to each boleto.
                    boleto.MensagemBanco = tabBancos.Texto;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.ItauAceite;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.ItauCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.ItauNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.ItauValorJurosMoraDia);
                        boleto.Carteira = tabBancos.ItauCarteira;
                        boleto.Layout = tabBancos.ItauLayout;
                        boleto.CampoBancoSequenciaArquivo = "ItauSequenciaArquivo";
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;
                    break;

                //BRADESCO
                case 237:
                // Two bank codes share this case and its columns.
                case 712:

                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.BancoVinculado = ConversorHelper.Int(tabBancos.BancoVinculado);

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.BradescoCarteira;
                        boleto.Convenio = tabBancos.BradescoConvenio;
                        boleto.ContaFaturizacao = tabBancos.BradescoContaFaturizacao;
                        boleto.Aceite = tabBancos.BradescoAceite;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.BradescoCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BradescoNumeroDiasProtesto);
                        boleto.CodigoCedente = tabBancos.BradescoCodigoCedente;
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BradescoValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.BradescoCodigoJurosMora);
                        boleto.Layout = tabBancos.BradescoLayout;
                        boleto.CampoBancoSequenciaArquivo = "BradescoSequenciaArquivo";
                    }
                    break;
                //CEF
                case 104:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.MensagemBanco = tabBancos.Texto;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.CodigoCedente = tabBancos.CaixaCodigoCedente;
                        boleto.Convenio = tabBancos.CaixaConvenio;
                        boleto.Aceite = tabBancos.CaixaAceite;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.CaixaCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.CaixaNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CaixaValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.CaixaCodigoJurosMora);
                        boleto.Carteira = tabBancos.CaixaCarteira;
                        boleto.CampoBancoSequenciaArquivo = "CaixaSequenciaArquivo";
                    }

                    // CaixaLayout is set outside the generic branch, so the flag choosing SICOB
                    // when true or SIGCB when false applies on both paths. It is not among the
                    // fields CarregarCobrancaRemessaBoletos copies.
                    if (ConversorHelper.Bool(tabBancos.CaixaLayout))
                        boleto.CaixaLayout = CaixaLayout.SICOB;
                    else
                        boleto.CaixaLayout = CaixaLayout.SIGCB;

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;

                    boleto.Layout = "240";
                    break;
                //SANTANDER
                case 8:
                // Three codes share this case.
                case 33:
                case 353:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.MensagemBanco = tabBancos.Texto;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.CodigoCedente = tabBancos.SantanderCodigoCedente;
                        boleto.Carteira = tabBancos.SantanderCarteira;
                        boleto.Aceite = tabBancos.SantanderAceite;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.SantanderCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.SantanderNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SantanderValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.SantanderCodigoJurosMora);
                        boleto.CampoBancoSequenciaArquivo = "SantanderSequenciaArquivo";
                    }
                    boleto.Layout = "240";
                    break;
                //BANRISUL
                case 41:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        // The company row's address is read even when the cedente description is
                        // used, so this case needs a company row in both branches.
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.BanrisulAceite;
                        boleto.CodigoCedente = tabBancos.BanrisulCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.BanrisulCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.BanrisulCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BanrisulNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BanrisulValorJurosMoraDia);
                        boleto.Carteira = tabBancos.BanrisulCarteira;
                        boleto.VersaoLayout = tabBancos.BanrisulVersaoLayout;
                        boleto.VersaoLayoutLote = tabBancos.BanrisulVersaoLayoutLote;
                        boleto.CampoBancoSequenciaArquivo = "BanrisulSequenciaArquivo";
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;

                    boleto.Layout = "240";
                    break;
                //Citibank
                case 745:

                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.CitiBankAceite;
                        boleto.CodigoCedente = tabBancos.CitiBankCodigoCedente;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.CitiBankCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.CitiBankNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CitiBankValorJurosMoraDia);
                        boleto.Carteira = tabBancos.CitiBankCarteira;
                        // Emi_ID comes from this bank's own company id column. On the generic path
                        // PopularDadosGenericos fills it from CobrancaIDEmpresa.
                        boleto.Emi_ID = tabBancos.CitiBankIDEmpresa;
                        boleto.CampoBancoSequenciaArquivo = "CitiBankSequenciaArquivo";
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;
                    boleto.Layout = "400";
                    break;
                //HSBC
                case 399:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.HSBCAceite;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.HSBCCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.HSBCCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.HSBCNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.HSBCValorJurosMoraDia);
                        boleto.Carteira = tabBancos.HSBCCarteira;
                        boleto.CampoBancoSequenciaArquivo = "HSBCSequenciaArquivo";
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;

                    boleto.Layout = "240";
                    break;
                //SAFRA
                case 422:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    // Agency and account are set inside each branch here. The generic path uses
                    // the common columns, while the specific path reads this bank's own prefixed
                    // agency, account and digit columns.
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                    {
                        PopularDadosGenericos(ref boleto, tabBancos);
                        boleto.Agencia = tabBancos.Agencia;
                        boleto.Conta = tabBancos.Conta;
                        boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                        boleto.DigitoConta = tabBancos.DigitoConta;
                    }
                    else
                    {
                        boleto.Carteira = tabBancos.SafraCarteira;
                        boleto.Aceite = tabBancos.SafraAceite;
                        boleto.CodigoCedente = tabBancos.SafraCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.SafraCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.SafraCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.SafraNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SafraValorJurosMoraDia);
                        boleto.Layout = tabBancos.SafraLayout;
                        boleto.ContaTitulosDescontados = ConversorHelper.Bool(tabBancos.SafraContaTitulosDescontados);
                        boleto.Agencia = tabBancos.SafraAgencia;
                        boleto.Conta = tabBancos.SafraConta;
                        boleto.DigitoAgencia = tabBancos.SafraDigitoAgencia;
                        boleto.DigitoConta = tabBancos.SafraDigitoConta;
                        boleto.CampoBancoSequenciaArquivo = "SafraSequenciaArquivo";
                    }
                    break;
                //UNICRED
                case 91:
                case 136:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                        boleto.Emi_Endereco = "";
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_Endereco = ConversorHelper.String(_dtEmpresa.Rows[0]["Endereco"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Cooperativa = tabBancos.UnicredCooperativa;
                        boleto.Aceite = tabBancos.UnicredAceite;
                        boleto.CodigoCedente = tabBancos.UnicredCodigoCedente;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.UnicredCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.UnicredCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.UnicredNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.UnicredValorJurosMoraDia);
                        boleto.Carteira = tabBancos.UnicredCarteira;
                        boleto.ParametroMovimento = tabBancos.UnicredParametroMovimento;
                        // TipoArquivo on the boleto is an int from the bank record. It is a
                        // different setting from the TipoArquivo enum that GerarRemessa sets on
                        // the remittance.
                        boleto.TipoArquivo = ConversorHelper.Int(tabBancos.UnicredTipoArquivo);
                        boleto.CampoBancoSequenciaArquivo = "UnicredSequenciaArquivo";
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                        boleto.Carteira = _filtros.Carteira;

                    boleto.Layout = "240";
                    break;
                //SICOOB
                case 756:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.SicoobAceite;
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.SicoobCodigoJurosMora);
                        boleto.Convenio = tabBancos.SicoobConvenio;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.SicoobCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.SicoobNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SicoobValorJurosMoraDia);
                        boleto.Layout = tabBancos.SicoobLayout;
                        boleto.CampoBancoSequenciaArquivo = "SicoobSequenciaArquivo";
                    }
                    break;
                //DAYCOVAL
                case 707:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Aceite = tabBancos.DaycovalAceite;
                        boleto.CodigoCedente = tabBancos.DaycovalCodigoCedente;
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.DaycovalValorJurosMoraDia);
                        boleto.CodigoOperacao = tabBancos.DaycovalCodigoOperacao;
                        boleto.AbreviaturaArquivo = tabBancos.DaycovalAbreviaturaArquivo;
                        boleto.CampoBancoSequenciaArquivo = "DaycovalSequenciaArquivo";
                    }

                    // Layout 400 is set after both branches. This matters for the generic path,
                    // because PopularDadosGenericos also writes Layout.
                    boleto.Layout = "400";
                    break;
                //PINE
                case 643:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.BancoVinculado = ConversorHelper.Int(tabBancos.BancoVinculado);

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.PineCarteira;
                        boleto.Aceite = tabBancos.PineAceite;
                        boleto.CodigoCedente = tabBancos.PineCodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.PineNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.PineValorJurosMoraDia);
                        boleto.CampoBancoSequenciaArquivo = "PineSequenciaArquivo";
                    }

                    boleto.Layout = "400";
                    break;
                //BIB
                case 604:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.BancoVinculado = ConversorHelper.Int(tabBancos.BancoVinculado);

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.BIBCarteira;
                        boleto.Aceite = tabBancos.BIBAceite;
                        boleto.CodigoCedente = tabBancos.BIBCodigoCedente;
                        boleto.CodigoOperacao = tabBancos.BIBCodigoOperacao;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BIBNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BIBValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.BIBCodigoJurosMora);
                        boleto.Convenio = tabBancos.BIBConvenio;
                        boleto.CampoBancoSequenciaArquivo = "BIBSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //QI
                case 329:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.QICarteira;
                        boleto.Aceite = tabBancos.QIAceite;
                        boleto.CodigoCedente = tabBancos.QICodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.QINumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.QIValorJurosMoraDia);
                        boleto.CampoBancoSequenciaArquivo = "QISequenciaArquivo";
                    }

                    boleto.Layout = "400";
                    break;

                //BMP
                case 274:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.BMPCarteira;
                        boleto.Aceite = tabBancos.BMPAceite;
                        boleto.CodigoCedente = tabBancos.BMPCodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BMPNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BMPValorJurosMoraDia);
                        boleto.CampoBancoSequenciaArquivo = "BMPSequenciaArquivo";
                        // GerarChaveAcessoNFeArquivoRemessa is set only on the specific path of
                        // this case. It is among the fields copied to each boleto.
                        boleto.GerarChaveAcessoNFeArquivoRemessa = ConversorHelper.Bool(tabBancos.GerarChaveAcessoNFeArquivoRemessa);
                    }

                    boleto.Layout = "400";
                    break;

                //AILOS
                case 85:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.AilosCarteira;
                        boleto.Aceite = tabBancos.AilosAceite;
                        boleto.Convenio = tabBancos.AilosConvenio;
                        boleto.CodigoCedente = tabBancos.AilosCodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.AilosNumeroDiasProtesto);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.AilosCodigoProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.AilosValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.AilosCodigoJurosMora);
                        boleto.CampoBancoSequenciaArquivo = "AilosSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //CRESOL
                case 133:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.CresolCarteira;
                        boleto.Aceite = tabBancos.CresolAceite;
                        boleto.Convenio = tabBancos.CresolConvenio;
                        boleto.CodigoCedente = tabBancos.CresolCodigoCedente;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.CresolCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.CresolNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.CresolValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.CresolCodigoJurosMora);
                        boleto.CampoBancoSequenciaArquivo = "CresolSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //ABCBrasil
                case 246:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.ABCBrasilCarteira;
                        boleto.Aceite = tabBancos.ABCBrasilAceite;
                        boleto.CodigoOperacao = tabBancos.ABCBrasilCodigoOperacao;
                        boleto.CodigoCedente = tabBancos.ABCBrasilCodigoCedente;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.ABCBrasilCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.ABCBrasilNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.ABCBrasilValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.ABCBrasilCodigoJurosMora);
                        boleto.CampoBancoSequenciaArquivo = "ABCBrasilSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //Banco do Nordeste
                case 4:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.BancoNordesteCarteira;
                        boleto.Aceite = tabBancos.BancoNordesteAceite;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BancoNordesteNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BancoNordesteValorJurosMora);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.BancoNordesteCodigoJurosMora);
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.BancoNordesteCodigoProtesto);
                        boleto.CampoBancoSequenciaArquivo = "BancoNordesteSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //C6 BANK
                case 336:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.C6BankCarteira;
                        boleto.Aceite = tabBancos.C6BankAceite;
                        boleto.CodigoCedente = tabBancos.C6BankCodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.C6BankNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.C6BankValorJurosMoraDia);
                        boleto.CampoBancoSequenciaArquivo = "C6BankSequenciaArquivo";
                    }

                    boleto.Layout = "400";
                    break;

                //BS2
                case 218:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.Carteira = tabBancos.BS2Carteira;
                        boleto.Aceite = tabBancos.BS2Aceite;
                        boleto.CodigoCedente = tabBancos.BS2CodigoCedente;
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.BS2NumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.BS2ValorJurosMoraDia);
                        boleto.CampoBancoSequenciaArquivo = "BS2SequenciaArquivo";
                    }

                    boleto.Layout = "400";
                    break;

                //SOFISA DIRETO
                case 637:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    boleto.BancoVinculado = ConversorHelper.Int(tabBancos.BancoVinculado);

                    if (camposGenericos)
                        PopularDadosGenericos(ref boleto, tabBancos);
                    else
                    {
                        boleto.CodigoCedente = tabBancos.SofisaCodigoCedente;
                        boleto.Carteira = tabBancos.SofisaCarteira;
                        boleto.Aceite = tabBancos.SofisaAceite;
                        boleto.CodigoProtesto = ConversorHelper.Int(tabBancos.SofisaCodigoProtesto);
                        boleto.NumeroDiasProtesto = ConversorHelper.Int(tabBancos.SofisaNumeroDiasProtesto);
                        boleto.ValorJurosMoraDia = ConversorHelper.Decimal(tabBancos.SofisaValorJurosMoraDia);
                        boleto.CodigoJurosMora = ConversorHelper.Int(tabBancos.SofisaCodigoJurosMora);
                        boleto.CampoBancoSequenciaArquivo = "SofisaSequenciaArquivo";
                    }

                    boleto.Layout = "240";
                    break;

                //Campos genericos
                case 84:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    // Codes 84, 99 and 460 always use the generic columns, whatever
                    // CobrancaUsaCamposGenericos says, and then fix the layout at 400.
                    PopularDadosGenericos(ref boleto, tabBancos);

                    boleto.Layout = "400";
                    break;

                //Campos genericos
                case 99:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                    }

                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;

                    PopularDadosGenericos(ref boleto, tabBancos);

                    boleto.Layout = "400";
                    break;

                //Campos genericos
                case 460:
                    if (tabBancos.DescricaoCedente != "")
                    {
                        boleto.Emi_RazaoSocial = tabBancos.DescricaoCedente;
                        boleto.Emi_CNPJ = tabBancos.CNPJCedente;
                    }
                    else
                    {
                        boleto.Emi_CNPJ = ConversorHelper.String(_dtEmpresa.Rows[0]["CNPJ"]);
                        boleto.Emi_RazaoSocial = ConversorHelper.String(_dtEmpresa.Rows[0]["RazaoSocial"]);
                    }
                    boleto.Agencia = tabBancos.Agencia;
                    boleto.Conta = tabBancos.Conta;
                    boleto.DigitoAgencia = tabBancos.DigitoAgencia;
                    boleto.DigitoConta = tabBancos.DigitoConta;
                    boleto.NumeroBanco = numeroBanco;
                    // Of the three generic-only cases, only this one copies BancoVinculado.
                    boleto.BancoVinculado = ConversorHelper.Int((object)tabBancos.BancoVinculado);

                    PopularDadosGenericos(ref boleto, tabBancos);

                    boleto.Layout = "400";
                    break;
            }
            // The template's fields reach the boletos only through CarregarCobrancaRemessaBoletos.
            // GerarRemessa also reads its LayoutCNAB, Layout and CampoBancoSequenciaArquivo
            // directly.
            return boleto;
        }

        /// <summary>
        /// Selects the candidate titles with payer, city and optional note data, using the column
        /// names RetornaBoletos reads. It is public, and a table it returns can be passed back
        /// through asTitulos.
        /// </summary>
        public System.Data.DataTable RetornaTitulos(bool habilitarDownloadXmlNFe)
        {
            StringBuilder sql = new StringBuilder();

            sql.AppendLine(" SELECT tit.codClientes as CodClientes ");
            sql.AppendLine("    , isnull(tit.DCAgencia,'') as DCAgencia ");
            sql.AppendLine("    , isnull(tit.DCConta,'') as DCConta ");
            sql.AppendLine("    , isnull(tit.codClientesAvalista,0) as CodClientesAvalista ");
            sql.AppendLine("    , tit.codEmpresas as CodEmpresas ");
            sql.AppendLine("    , isnull(tit.BoletoNumeroAgrupamento,'') as BoletoNumeroAgrupamento ");
            // A null boleto column becomes 2, which RetornaBoletos maps to Emitente.Banco.
            sql.AppendLine("    , isnull(tit.boleto,2) as Emitente ");
            sql.AppendLine("    , tit.registro ");
            sql.AppendLine("    , tit.NossoNumero as NossoNumero ");
            sql.AppendLine("    , tit.CodigoBarras ");
            sql.AppendLine("    , tit.Sequencia as Seq ");
            sql.AppendLine("    , tit.cod as CodTitulo ");
            sql.AppendLine("    , tit.Numero as Numero ");
            sql.AppendLine("    , tit.DataProgramacao as DataVencimento ");
            sql.AppendLine("    , tit.DataEmissao as DataEmissao ");
            // Open amount is value plus bank fee plus additional value minus amount paid, with
            // nulls as zero, so 100 + 2.50 + 0 - 30 gives 72.50. A null tit.Valor makes the whole
            // expression null.
            sql.AppendLine("    , tit.Valor + isnull(tit.taxaBancaria,0) + isnull(tit.ValorAdicional,0) - isnull(tit.ValorPago,0) as Valor ");
            sql.AppendLine("    , cli.cpf as cpf ");
            sql.AppendLine("    , cli.cnpj  as cnpj ");
            sql.AppendLine("    , cli.descricao as NomeCliente ");
            sql.AppendLine("    , cli.enderecoPagamento + ' ' + cli.EnderecoNumeroPagamento + ' ' + cli.EnderecoComplementoPagamento as EnderecoCliente ");
            sql.AppendLine("    , cli.cepPagamento as CEPCliente ");
            sql.AppendLine("    , cli.bairroPagamento as BairroCliente ");
            sql.AppendLine("    , cid.descricao as CidadeCliente ");
            sql.AppendLine("    , cid.Estado as EstadoCliente ");
            sql.AppendLine("    , isnull(tit.boletoJurosMora,0) as JurosMora ");
            sql.AppendLine("    , isnull(tit.boletoProtesto,0) as Protesto ");
            sql.AppendLine("    , isnull(tit.BoletoMulta,0) as Multa ");
            // The raw title value, kept separately so RetornaBoletos can scale
            // DescontoPontualidadeValor by Valor over this figure.
            sql.AppendLine("    , isnull(tit.Valor,0) as ValorOriginalTitulo");
            sql.AppendLine("    , isnull(tit.DescontoPontualidadeValor,0) as DescontoPontualidadeValor ");
            sql.AppendLine("    , isnull(tit.DescontoPontualidadePercentual,0) as DescontoPontualidadePercentual ");
            sql.AppendLine("    , isnull(tit.DescontoAntecipacao,0) as DescontoAntecipacao ");
            sql.AppendLine("    , isnull(tit.BoletoAbatimento,0) as BoletoAbatimento ");

            if (habilitarDownloadXmlNFe)
            {
                // The NFSEID column is preferred when not empty, then the NFeID column, then an
                // empty string. NULLIF turns an empty NFSEID into null, so the isnull around it
                // falls through to NFeID.
                sql.AppendLine("    , isnull(isnull(NULLIF(isnull(nt.NFSEID,''),''),nt.NFeID), '') as NFeID ");
                sql.AppendLine("    , isnull(nt.DataEmissao,'') as DataEmissaoNota ");
                sql.AppendLine("    , isnull(nt.NumeroNota,0) as NumeroNota ");
                sql.AppendLine("    , isnull(nt.ValorContabil,0) as ValorContabilNota ");
                sql.AppendLine("    , isnull(nt.Modelo,'') as Modelo ");
            }
            else
            {
                // The placeholders keep the same column names, so the row lookups in
                // RetornaBoletos work whichever branch ran.
                sql.AppendLine("    , '' as NFeID ");
                sql.AppendLine("    , '' as DataEmissaoNota ");
                sql.AppendLine("    , 0 as NumeroNota ");
                sql.AppendLine("    , 0.0 as ValorContabilNota ");
                sql.AppendLine("    , '' as Modelo ");
            }

            sql.AppendLine(" FROM TAB_FinanceiroTitulos tit ");
            // The inner joins drop titles whose client row or payment city row is missing.
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.cod = tit.codClientes ");
            sql.AppendLine(" INNER JOIN TAB_Cidades cid on cid.cod = cli.codCidadesPagamento ");
            // The notes join is outer, so titles without a note stay. It is also needed because
            // RetornaFiltrosSQL may filter on the nt alias.
            sql.AppendLine(" LEFT OUTER JOIN TAB_Notas nt on tit.CodNotas = nt.Cod ");
            sql.AppendLine(" WHERE 1 = 1 ");
            // Titles with FormaPagamento T are excluded. WHERE 1 = 1 lets every later condition
            // start with and.
            sql.AppendLine("    and tit.FormaPagamento <> 'T' ");

            string retorno = RetornaFiltrosSQL();

            if (!string.IsNullOrWhiteSpace(retorno))
                sql.AppendLine(retorno);

            // The optional list of title codes narrows the result to those codes. The
            // null-conditional makes a null list act like an empty one, and the codes are joined
            // with commas into an IN list.
            if (_filtros.CodigosBoletos?.Count > 0)
                sql.AppendLine("   and (tit.Cod in(" + String.Join(",", _filtros.CodigosBoletos) + "))");

            // Sorting by grouping number puts ungrouped titles, whose number is empty, ahead of
            // grouped ones and keeps each group's rows together. The skip logic in RetornaBoletos
            // does not depend on this order.
            sql.AppendLine(" ORDER BY isnull(tit.BoletoNumeroAgrupamento,'') ");

            return _db.GerarTabela(sql.ToString(), "Titulos");
        }

        /// <summary>
        /// Loads the issuer company, by code when the filters name one and otherwise by the bank
        /// record's cedente CNPJ. It is public, and its result can be supplied through asEmpresa.
        /// Either query may return no rows; the bank cases that then read the first row throw.
        /// </summary>
        public System.Data.DataTable RetornaEmpresa(string cnpjCedente)
        {
            StringBuilder sql = new StringBuilder();

            // A positive CodEmpresas picks that company directly and ignores cnpjCedente.
            if (_filtros.CodEmpresas > 0)
            {
                sql.AppendLine(" SELECT * ");
                sql.AppendLine(" FROM TAB_Empresas ");
                sql.AppendLine($" WHERE Cod = {_filtros.CodEmpresas} ");
            }
            else
            {
                // Without a company filter the run may span several companies, so a cedente CNPJ
                // on the bank record is required. A null or blank one raises
                // RegraDeNegocioException with a user-facing message.
                if (string.IsNullOrWhiteSpace(cnpjCedente))
                    throw new RegraDeNegocioException("Não é permitido gerar remessa de várias empresas juntas sem a informação do CNPJ Cedente no cadastro do banco selecionado.");

                // top 1 takes a single company when several rows share the CNPJ. Quotes in the
                // CNPJ are doubled for the SQL literal.
                sql.AppendLine(" SELECT top 1 * ");
                sql.AppendLine(" FROM TAB_Empresas ");
                sql.AppendLine(" WHERE CNPJ = '" + cnpjCedente.Replace("'", "''") + "' ");
            }


            return _db.GerarTabela(sql.ToString(), "Empresa");
        }

        /// <summary>
        /// Builds the filter lines shared by RetornaTitulos and the group-total query in
        /// RetornaBoletos. Each line starts with and, so the text must follow an existing WHERE,
        /// and the caller's query must alias titles as tit and notes as nt. At least one line is
        /// always added, because both branches of the type test append one.
        /// </summary>
        private string RetornaFiltrosSQL()
        {
            StringBuilder psql = new StringBuilder();

            // The company and bank filters apply only for positive codes. Zero or negative means
            // no restriction.
            if (_filtros.CodEmpresas > 0)
                psql.AppendLine($"    and tit.CodEmpresas = {_filtros.CodEmpresas} ");

            if (_filtros.CodBancos > 0)
                psql.AppendLine($"    and tit.CodBancos = {_filtros.CodBancos} ");

            // TipoArquivo B selects titles issued as boleto that have a NossoNumero and Registro
            // C. Any other value selects titles with DebitoConta set and filters dates on
            // DCDataGeracao instead of BoletoDataGeracao.
            if (_filtros.TipoArquivo == "B")
            {
                psql.AppendLine($"    and isnull(tit.Boleto,0) > 0 ");
                psql.AppendLine("    and isnull(tit.NossoNumero,'') <> '' ");
                psql.AppendLine("    and isnull(tit.Registro,'') = 'C' ");

                // The wallet filter applies only to boleto titles and matches the wallet stored on
                // each title.
                if (!string.IsNullOrWhiteSpace(_filtros.Carteira))
                    psql.AppendLine("    and tit.boletocarteira = '" + _filtros.Carteira.Replace("'", "''") + "' ");

                // Dates are passed as text and converted with SQL Server style 103,
                // day/month/year, so DataInicial and DataFinal must be in that form. Both bounds
                // use inclusive comparisons.
                if (!string.IsNullOrWhiteSpace(_filtros.DataInicial))
                    psql.AppendLine("    and tit.BoletoDataGeracao >= convert(datetime,'" + _filtros.DataInicial.Replace("'", "''") + "', 103) ");

                if (!string.IsNullOrWhiteSpace(_filtros.DataFinal))
                    psql.AppendLine("    and tit.BoletoDataGeracao <= convert(datetime,'" + _filtros.DataFinal.Replace("'", "''") + "', 103) ");
            }
            else
            {
                // Direct-debit path: titles must have DebitoConta above zero, and the wallet
                // filter is not applied.
                psql.AppendLine($"    and isnull(tit.DebitoConta,0) > 0 ");

                if (!string.IsNullOrWhiteSpace(_filtros.DataInicial))
                    psql.AppendLine("    and tit.DCDataGeracao >= convert(datetime,'" + _filtros.DataInicial.Replace("'", "''") + "', 103) ");

                if (!string.IsNullOrWhiteSpace(_filtros.DataFinal))
                    psql.AppendLine("    and tit.DCDataGeracao <= convert(datetime,'" + _filtros.DataFinal.Replace("'", "''") + "', 103) ");
            }

            if (_filtros.CodClientes > 0)
                psql.AppendLine($"    and tit.CodClientes = {_filtros.CodClientes} ");

            // The transporter filter goes through the note. A title with no note has 0 here, so
            // any positive transporter code excludes it.
            if (_filtros.CodTransportador > 0)
                psql.AppendLine($"    and isnull(nt.CodTransportadores,0) = {_filtros.CodTransportador} ");

            // Automatic runs take only titles not yet flagged EnviadoBanco.
            if (_filtros.RotinasAutomaticas)
                psql.AppendLine("    and isnull(tit.EnviadoBanco, 0) = 0 ");

            return psql.ToString();
        }

        /// <summary>
        /// Copies the shared Cobranca-prefixed bank columns onto the template. It is used when the
        /// bank record opts into generic fields, and always for codes 84, 99 and 460. It writes
        /// Layout, which cases with a fixed layout override afterwards. It does not touch
        /// CampoBancoSequenciaArquivo, agency, account or issuer fields. A null bank leaves the
        /// boleto unchanged.
        /// </summary>
        private void PopularDadosGenericos(ref MV_Boleto boleto, TAB_Bancos banco)
        {
            if (banco == null)
                return;

            boleto.Aceite = banco.CobrancaAceite;
            boleto.CodigoCedente = banco.CobrancaCodigoCedente;
            boleto.Carteira = banco.CobrancaCarteira;
            boleto.CodigoJurosMora = ConversorHelper.Int(banco.CobrancaCodigoJurosMora);
            boleto.CodigoProtesto = ConversorHelper.Int(banco.CobrancaCodigoProtesto);
            boleto.NumeroDiasProtesto = ConversorHelper.Int(banco.CobrancaNumeroDiasProtesto);
            // Layout set here lasts only in cases that do not assign a fixed layout after this
            // call.
            boleto.Layout = banco.CobrancaLayout;
            boleto.CodigoNegativacao = ConversorHelper.Int(banco.CobrancaCodigoNegativacao);
            boleto.Posto = banco.CobrancaPosto;
            boleto.Convenio = banco.CobrancaConvenio;
            boleto.CodigoCarteira = ConversorHelper.Int(banco.CobrancaTipoCarteira);
            boleto.NumeroDiasNegativacao = ConversorHelper.Int(banco.CobrancaNumeroDiasNegativacao);
            boleto.Emi_ID = banco.CobrancaIDEmpresa;
            boleto.CodigoOperacao = banco.CobrancaCodigoOperacao;
            boleto.AbreviaturaArquivo = banco.CobrancaAbreviaturaArquivo;
            boleto.Cooperativa = banco.CobrancaCooperativa;
            boleto.DiasLimitePagamento = ConversorHelper.Int(banco.CobrancaDiasLimitePagamento);
            boleto.AgenciaBancoVinculado = banco.CobrancaAgenciaBancoVinculado;
            boleto.CodigoCedenteBancoVinculado = banco.CobrancaCodigoCedenteBancoVinculado;
            boleto.CarteiraBancoVinculado = banco.CobrancaCarteiraBancoVinculado;
            boleto.ValorJurosMoraDia = ConversorHelper.Decimal(banco.CobrancaValorJurosMoraDia);
            boleto.ContaFaturizacao = banco.CobrancaContaFaturizacao;
            boleto.VersaoLayout = banco.CobrancaVersaoLayout;
            boleto.VersaoLayoutLote = banco.CobrancaVersaoLayoutLote;
            boleto.ContaTitulosDescontados = ConversorHelper.Bool(banco.CobrancaContaTitulosDescontados);
            boleto.ParametroMovimento = banco.CobrancaParametroMovimento;
            boleto.TipoArquivo = ConversorHelper.Int(banco.CobrancaTipoArquivo);
        }

        /// <summary>
        /// Copies the template's issuer, account, wallet, protest, interest and file fields onto
        /// every boleto, overwriting what they held; amounts, dates, payer, guarantor and discounts
        /// are left alone. Template fields outside this list, such as Layout, CaixaLayout,
        /// CodigoOperacao, AbreviaturaArquivo, NumeroDiasNegativacao, DiasLimitePagamento and the
        /// BancoVinculado-suffixed agency, cedente and wallet, are not copied. A new bank setting
        /// the boletos must carry therefore needs a line here.
        /// </summary>
        private void CarregarCobrancaRemessaBoletos(List<MV_Boleto> boletos, MV_Boleto boletoBase)
        {
            foreach (var boleto in boletos)
            {
                boleto.Aceite = boletoBase.Aceite;
                boleto.Agencia = boletoBase.Agencia;
                // BancoVinculado is overwritten on every boleto with the template's value, which
                // stays at its default for banks whose case does not set it.
                boleto.BancoVinculado = boletoBase.BancoVinculado;
                boleto.Carteira = boletoBase.Carteira;
                boleto.CodigoCarteira = boletoBase.CodigoCarteira;
                boleto.CodigoCedente = boletoBase.CodigoCedente;
                boleto.CodigoJurosMora = boletoBase.CodigoJurosMora;
                boleto.CodigoProtesto = boletoBase.CodigoProtesto;
                boleto.Conta = boletoBase.Conta;
                boleto.ContaFaturizacao = boletoBase.ContaFaturizacao;
                boleto.Convenio = boletoBase.Convenio;
                boleto.Cooperativa = boletoBase.Cooperativa;
                boleto.DigitoAgencia = boletoBase.DigitoAgencia;
                boleto.DigitoConta = boletoBase.DigitoConta;
                // Issuer identity comes only from the template. The per-title step never sets
                // these fields.
                boleto.Emi_CNPJ = boletoBase.Emi_CNPJ;
                boleto.Emi_Endereco = boletoBase.Emi_Endereco;
                boleto.Emi_RazaoSocial = boletoBase.Emi_RazaoSocial;
                boleto.NumeroBanco = boletoBase.NumeroBanco;
                boleto.NumeroDiasProtesto = boletoBase.NumeroDiasProtesto;
                boleto.ParametroMovimento = boletoBase.ParametroMovimento;
                boleto.Posto = boletoBase.Posto;
                boleto.ValorJurosMoraDia = boletoBase.ValorJurosMoraDia;
                boleto.VersaoLayout = boletoBase.VersaoLayout;
                boleto.CodigoNegativacao = boletoBase.CodigoNegativacao;
                boleto.ContaTitulosDescontados = boletoBase.ContaTitulosDescontados;
                boleto.Emi_ID = boletoBase.Emi_ID;
                boleto.MensagemBanco = boletoBase.MensagemBanco;
                boleto.TipoArquivo = boletoBase.TipoArquivo;
                boleto.GerarChaveAcessoNFeArquivoRemessa = boletoBase.GerarChaveAcessoNFeArquivoRemessa;
                boleto.VersaoLayoutLote = boletoBase.VersaoLayoutLote;
            }
        }
    }
}
