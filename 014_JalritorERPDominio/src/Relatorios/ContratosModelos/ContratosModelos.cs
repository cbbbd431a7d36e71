/*
 * Fills a stored document template with database data and outputs it in one of two ways. In the
 * HTML way, bracketed tags in the template text are replaced with values and the result goes to
 * GerarReport. In the report way, the data is bound to an RDLC report file. The constructor loads
 * the template row into fields. Each public Gerar/Emite method then calls a RetornaDados* method,
 * which builds a DataSet of named tables. For HTML templates the matching TrocaTags* method
 * rewrites _modeloContrato in place before GerarImpressao or GerarBytes renders it. Otherwise the
 * DataSet is reshaped against the report file and handed to GerarRelatorio. Because tag
 * replacement changes _modeloContrato, an instance fills its template only once; a second call
 * finds the tags already gone.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.ContratosModelos
{
    using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
    using Graos = Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Graos;
    /// <summary>
    /// One instance is tied to one template code. It keeps the template and its output settings in
    /// fields shared by every private step, so a caller constructs it, calls one generation method
    /// and reads the output through the UpdatePanel or the returned value.
    /// </summary>
    public class ContratosModelos
    {
        /// <summary>
        /// Database context used for every query, for PegaCampo lookups and for the session user
        /// whose client and company codes pick the template folder and the report logo.
        /// </summary>
        private Repositorio.DataBaseEntities _db;
        /// <summary>
        /// Passed to GerarReport and to the report viewer as the target for the output. It may be
        /// null; the constructor does not check it.
        /// </summary>
        private UpdatePanel _upp;
        /// <summary>
        /// Output mode read from the Formato column. GerarImpressao and GerarBytes compare it with
        /// "WORD" and "PDF", and any other text falls through to their remaining branch.
        /// </summary>
        private string _modoImpressao;
        /// <summary>
        /// Template text. TrocaTag replaces tags inside it in place, so after a TrocaTags* method
        /// it holds the filled document rather than the stored template.
        /// </summary>
        private string _modeloContrato;
        /// <summary>
        /// Written by RetornaDadosContratoGraosCPR and read later by TrocaTagsDadosContratoGraosCPR
        /// to decide whether the settlement tags are filled, so those two must run in that order on
        /// the same instance.
        /// </summary>
        private int _codContratosGraosCPRBaixa;
        /// <summary>
        /// Selects the HTML tag-replacement path or the RDLC report path in each public generation
        /// method.
        /// </summary>
        private FormatoImpressao _formatoimpresao;
        /// <summary>
        /// Report file name as stored on the template row, with or without the .rdlc extension.
        /// </summary>
        private string _arquivo;
        /// <summary>
        /// Absolute path of the report file built from _arquivo. It is computed for every template,
        /// including HTML ones.
        /// </summary>
        private string _caminhoArquivo;

        #region Construtor

        /// <summary>
        /// When no context is passed, a new DataBaseEntities is created and used by this instance
        /// only. The template is loaded right away, so a report template whose file is missing
        /// makes the constructor itself throw.
        /// </summary>
        public ContratosModelos(int codModelo, Repositorio.DataBaseEntities db = null, UpdatePanel upp = null)
        {
            if (db != null) _db = db;
            else _db = new Repositorio.DataBaseEntities();

            _upp = upp;
            // When no row matches codModelo, the template fields keep their defaults: null strings
            // and the enum's default value.
            CarregarModeloContrato(codModelo);
        }

        #endregion Construtor

        #region Métodos Privados

        /// <summary>
        /// Reads the single template row for codModelo. The integer code is concatenated into the
        /// SQL text, and only the first returned row is used.
        /// </summary>
        private void CarregarModeloContrato(int codModelo)
        {
            string sql = " Select Texto, Formato, FormatoImpressao, Arquivo ";
            sql += " From TAB_ContratosModelos ";
            sql += " where Cod = " + codModelo.ToString();

            DataTable dt = _db.GerarTabela(sql, "tab");
            if (dt.Rows.Count > 0)
            {
                DataRow dr = dt.Rows[0];
                _modoImpressao = dr["Formato"].ToString();
                _modeloContrato = dr["Texto"].ToString();
                // EnumHelper.RetornaEnum turns the stored text of FormatoImpressao into the enum
                // value that the public methods branch on.
                _formatoimpresao = EnumHelper.RetornaEnum<FormatoImpressao>(dr["FormatoImpressao"].ToString());
                _arquivo = dr["Arquivo"].ToString();
                // The path is built even for HTML templates. RetornaDiretorioCompletoArquivo needs
                // an active HTTP request and a session user.
                _caminhoArquivo = RetornaDiretorioCompletoArquivo(_arquivo);
                // Only report-format templates need the file on disk. HTML templates go on even if
                // the computed path does not exist.
                if (_formatoimpresao == FormatoImpressao.ReportViewer && !File.Exists(_caminhoArquivo))
                    throw new RegraDeNegocioException("Não foi possível gerar a impressão, pois o arquivo de modelo não foi encontrado!");
            }
        }
        /// <summary>
        /// Maps the client's template folder through the current request's Server.MapPath and joins
        /// the file name. The ".rdlc" extension is added only when the name does not already
        /// contain it. For example, "Contrato" becomes "&lt;folder&gt;\Contrato.rdlc" and
        /// "Contrato.rdlc" stays as given.
        /// </summary>
        private string RetornaDiretorioCompletoArquivo(string arquivo)
        {
            string arq = string.Empty;
            // Contains matches anywhere in the name and is case-sensitive, so a name ending in
            // ".RDLC" gets a second extension appended.
            if (arquivo.Contains(".rdlc"))
                arq = Path.Combine(HttpContext.Current.Server.MapPath(new PathCliente(_db.SessionUser.CodigoCliente).ContratosModelosFolder()),
                                                                       arquivo);
            else
                arq = Path.Combine(HttpContext.Current.Server.MapPath(new PathCliente(_db.SessionUser.CodigoCliente).ContratosModelosFolder()),
                                       arquivo + ".rdlc");
            return arq;
        }

        /// <summary>
        /// Método de alteração da tag para o texto completo.
        /// </summary>
        private void TrocaTag(string tag, string texto)
        {
            // The template editor may wrap a tag in a DivTag div, either with or without
            // contenteditable. The first two replacements strip that wrapper, so the value is not
            // left inside a styled div, and the third replaces every bare occurrence.
            // String.Replace is ordinal and case-sensitive, so "[Quebra_Pagina]" and
            // "[quebra_pagina]" count as different tags. An empty texto simply removes the tag.
            _modeloContrato = _modeloContrato.ToString().Replace("<div contenteditable = 'false' class='DivTag'>" + tag + "</div>", tag);
            _modeloContrato = _modeloContrato.ToString().Replace("<div class='DivTag'>" + tag + "</div>", tag);
            _modeloContrato = _modeloContrato.ToString().Replace(tag, texto);
        }

        /// <summary>
        /// Renders the filled template through GerarReport according to _modoImpressao. Modes other
        /// than "WORD" and "PDF" produce no output here. It works on whatever TrocaTag calls have
        /// already done to _modeloContrato, so the data tags must be replaced first.
        /// </summary>
        private void GerarImpressao()
        {
            GerarReport report;
            if (_modoImpressao.Equals("WORD"))
            {
                // Word output gets a CSS page-break div in place of the capitalized page-break tag
                // before the text is handed over in WORD format.
                TrocaTag("[Quebra_Pagina]", "<div style='page-break-before:always'>&nbsp;</div>");
                report = new GerarReport(_upp);
                report.Gerar(_modeloContrato, GerarReport.Format.WORD);
            }
            else if (_modoImpressao.Equals("PDF"))
            {
                _modeloContrato.ToString().Replace("<div style=''page-break-before:always''><span style=''display:none''>\u00A0</span></div>", "<p><QuebraPagina /></p>");
                // PDF output gets a QuebraPagina element as the page-break marker. The text is
                // then turned into a report stream and generated from that.
                TrocaTag("[Quebra_Pagina]", "<p><QuebraPagina /></p>");
                report = new GerarReport(_upp);

                report.Gerar(report.GerarMemoryStreamReport(_modeloContrato));
            }
        }

        /// <summary>
        /// Returns the rendered document as bytes instead of sending it to the page. Unlike
        /// GerarImpressao, it looks for the lowercase "[quebra_pagina]" tag, so a template that
        /// uses the capitalized form keeps that tag here.
        /// </summary>
        public byte[] GerarBytes()
        {
            // Any mode other than WORD or PDF keeps Format.HTML (the template as it is), and the
            // template is passed on without page-break replacement.
            GerarReport.Format formato = GerarReport.Format.HTML;
            if (_modoImpressao == "WORD")
            {
                formato = GerarReport.Format.WORD;
                // Same page-break div as the Word branch of GerarImpressao, but matched on the
                // lowercase tag spelling.
                TrocaTag("[quebra_pagina]", "<div style='page-break-before:always'>&nbsp;</div>");
            }
            else if (_modoImpressao == "PDF")
            {
                _modeloContrato.ToString().Replace("<div style=''page-break-before:always''><span style=''display:none''>\u00A0</span></div>", "<p><quebrapagina /></p>");
                // PDF mode only swaps the page-break tag; the format stays HTML, and
                // GerarBytesReport receives the marker text.
                TrocaTag("[quebra_pagina]", "<p><quebrapagina /></p>");
            }

            // A new GerarReport is built for each call, and the format picked above decides the
            // kind of bytes returned.
            return new GerarReport(_upp).GerarBytesReport(_modeloContrato, formato);
        }

        /// <summary>
        /// Builds a one-row table for a client and names it "dsClientes", or
        /// "dsClientes_&lt;sufixo&gt;" when a suffix is given, so that several client tables (main,
        /// broker, authorized, guarantor) can sit in one DataSet. When codClientes is zero or
        /// negative, the SQL text stays empty and is still passed to GerarTabela.
        /// </summary>
        private DataTable RetornaDadosClientes(int codClientes, int codClientesInscricoes, string sufixo = "")
        {
            string dsClientes = "dsClientes";
            string sqlCli = string.Empty;
            if (codClientes > 0)
            {
                sqlCli = "  Select cli.Cod as CodCliente, ";
                sqlCli += " cli.Descricao As NomeCliente, ";
                sqlCli += " isnull(cli.NomeFantasia,'') As NomeFantasia, ";
                sqlCli += " isnull(cli.CPF,'') As CPFCliente, ";
                // TipoPessoa 0 means an individual, so the CPF is picked; any other value picks
                // the CNPJ. The Tipo column uses the same test.
                sqlCli += " (case TipoPessoa when 0 then cli.CPF else cli.CNPJ end) As CPFCNPJCliente, ";
                sqlCli += " (case TipoPessoa when 0 then 'Pessoa Física' else 'Pessoa Jurídica' end) As Tipo, ";
                // A positive inscription code makes the address, district, ZIP and city come from
                // that inscription and its city. Otherwise they come from the client record
                // itself.
                if (codClientesInscricoes > 0)
                {
                    sqlCli += " ie.Endereco + ' ' + ie.EnderecoNumero + ' ' + ie.EnderecoComplemento as EnderecoCliente,";
                    sqlCli += " ie.Bairro as BairroCliente,";
                    sqlCli += " ie.CEP as CEPCliente, ";
                    sqlCli += " cidIE.Descricao as CidadeCliente,";
                    sqlCli += " cidIE.Estado as UFCidadeCliente, ";
                }
                else
                {
                    sqlCli += " cli.Endereco + ' ' + cli.EnderecoNumero + ' ' + cli.EnderecoComplemento as EnderecoCliente,";
                    sqlCli += " cli.Bairro as BairroCliente,";
                    sqlCli += " cli.CEP as CEPCliente, ";
                    sqlCli += " cidCli.Descricao as CidadeCliente,";
                    sqlCli += " cidCli.Estado as UFCidadeCliente, ";
                }
                sqlCli += " isnull(cli.InscricaoEstadual,'') as CliIE,";
                // The IE column is always read from the joined inscription row.
                // TrocaTagsDadosClientes falls back to CliIE when it is empty.
                sqlCli += " isnull(ie.Inscricao,'') as IE,";
                sqlCli += " isnull(cli.RG,'') as RGCliente, ";
                sqlCli += " isnull(cli.Profissao,'') as Profissao, ";
                sqlCli += " isnull(cli.EstadoCivil,0) as EstadoCivil, ";
                // Takes the general-type e-mail with the highest Cod, which is the most recently
                // inserted one; an empty string when there is none.
                sqlCli += " isnull((Select top 1 email from TAB_ClientesEmail where CodClientes = cli.cod and tipo =" + EnumHelper.RetornaIdDoEnumerado(TipoEmail.Geral).ToString() + " order by cod desc ),'') as EmailCliente, ";
                // Single phone column holding the phone row with the highest Cod for this client.
                sqlCli += " isnull((Select top 1 Descricao from TAB_Telefones where CodCadastro = cli.cod and Tabela = 'TAB_Clientes' order by cod desc ),'') as TelefoneCliente, ";
                sqlCli += " cli.Cod as CodCliente, ";
                // Joins all the client's phones with ", " through FOR XML PATH, then cuts the last
                // character. LEN ignores trailing spaces, so for "1111, 2222, " it counts 11 and
                // LEFT keeps "1111, 2222". With no phones the subquery gives NULL and ISNULL
                // returns ''.
                sqlCli += " ISNULL( ";
                sqlCli += "    ( ";
                sqlCli += "      SELECT LEFT(Telefones, LEN(Telefones) - 1) ";
                sqlCli += "      FROM ( ";
                sqlCli += "        SELECT ";
                sqlCli += "          (SELECT Fone.Descricao + ', '  ";
                sqlCli += "           FROM TAB_Telefones fone  ";
                sqlCli += "           WHERE fone.CodCadastro = cli.Cod  ";
                sqlCli += "             AND fone.Tabela = 'TAB_Clientes'  ";
                sqlCli += "           FOR XML PATH('')) AS Telefones ";
                sqlCli += "      ) AS Lista ";
                sqlCli += "    ), '' ";
                sqlCli += "  ) AS TelefonesClientes, ";
                sqlCli += " isnull(cat.Descricao,'') as Categoria, ";
                sqlCli += " isnull(cli.DataNascimento,'') as DataNascimento, ";
                sqlCli += " isnull(cli.Nacionalidade, '') as Nacionalidade ";
                sqlCli += " From TAB_Clientes cli ";
                // The inscription join matches the given inscription code directly rather than
                // through the client's key, so the caller is responsible for passing an
                // inscription of this client.
                sqlCli += " Left Join TAB_ClientesInscricoes ie on ie.Cod = " + codClientesInscricoes.ToString();
                sqlCli += " Left Join TAB_Cidades cidIE on cidIE.Cod = ie.CodCidades ";
                sqlCli += " Left Join TAB_ClientesCategoria cat on cli.CodClientesCategoria = cat.Cod ";
                // Inner join on the client's own city, so a client without a city code returns no
                // row even when an inscription address is used.
                sqlCli += " Inner Join TAB_Cidades cidCli on cidCli.Cod = cli.CodCidades";
                sqlCli += " Where cli.Cod = " + codClientes.ToString();
            }

            if (sufixo != "")
            {
                // Example: sufixo "Avalista" gives the table name "dsClientes_Avalista", which
                // TrocaTagsDocumentoAuxiliarNota looks up by that exact name.
                dsClientes = dsClientes + "_" + sufixo;
            }

            DataTable dtCliente = _db.GerarTabela(sqlCli, dsClientes);
            // The column is added before the row check, so it exists even on an empty table.
            dtCliente.Columns.Add("DataNascimentoExtenso", typeof(string));

            if (dtCliente.Rows.Count > 0)
            {
                // The stored birth date is formatted, parsed back to a date and written out in
                // words for the DataNascimentoExtenso tag.
                dtCliente.Rows[0]["DataNascimentoExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(FormatHelper.Data(dtCliente.Rows[0]["DataNascimento"].ToString())));
                var cnpjCPFCliente = dtCliente.Rows[0]["CPFCNPJCliente"].ToString();
                // The check uses the raw length: 11 characters are formatted as CPF and 14 as
                // CNPJ. Values of any other length, such as ones already punctuated, are left
                // unchanged.
                if (cnpjCPFCliente.Length == 11) dtCliente.Rows[0]["CPFCNPJCliente"] = FormatHelper.CPF(dtCliente.Rows[0]["CPFCNPJCliente"].ToString());
                if (cnpjCPFCliente.Length == 14) dtCliente.Rows[0]["CPFCNPJCliente"] = FormatHelper.CNPJ(dtCliente.Rows[0]["CPFCNPJCliente"].ToString());
            }

            return dtCliente;
        }

        /// <summary>
        /// Método para recuperar os dados da empresa.
        /// </summary>
        private DataTable RetornaDadosEmpresa(int codEmpresas)
        {
            // Company data for the emp_ tags and the dsEmpresa report table. The inner join on
            // city means a company without a city returns no row, and TrocaTagsDadosEmpresa reads
            // Rows[0] without checking.
            string sql = " Select emp.Endereco + ' ' + emp.EnderecoNr as Endereco, ";
            sql += " emp.RazaoSocial, ";
            sql += " emp.CNPJ, ";
            sql += " isnull(emp.InscricaoEstadual,'') as InscricaoEstadual, ";
            sql += " isnull(emp.Bairro,'') as Bairro, ";
            sql += " isnull(emp.CEP,'') as CEP, ";
            sql += " isnull(emp.Telefone,'') as Telefone, ";
            sql += " cid.Descricao As Cidade, ";
            sql += " cid.Estado As UF ";
            sql += " From TAB_Empresas emp ";
            sql += " Inner Join TAB_Cidades cid On cid.Cod = emp.CodCidades";
            sql += " Where emp.Cod = " + codEmpresas.ToString();

            return _db.GerarTabela(sql, "dsEmpresa");
        }

        /// <summary>
        /// Items delivered under a contract, as the dsItensAtendidos table. ValorUnitario is
        /// derived as the line total over its quantity; for example, Valor 60.00 and Quantidade 3
        /// give 20.00.
        /// </summary>
        private DataTable RetornaDadosItensAtendidos(int codContrato)
        {
            string sql = " Select p.Descricao as ProdutoDescricao,";
            sql += " contItens.Quantidade as Quantidade,";
            sql += " ISNULL(contItens.Valor / contItens.Quantidade, 0) as ValorUnitario , ";
            sql += " ISNULL(contItens.Valor, 0) as ValorTotal,";
            sql += " ISNULL(contItens.NumeroSerie, '') as NumeroSerie, ";
            sql += " ISNULL(contItens.NumeroNota, '') as NumeroNota, ";
            sql += " convert(date,contItens.DataNota, 104) as DataNota, ";
            sql += " ISNULL(contItens.Observacoes, '') as Observacoes ";
            sql += " from TAB_ContratosItensAtendidos contItens";
            sql += " inner join tab_produtos p on p.Cod = contItens.CodProdutos";
            sql += " where contItens.CodContratos = " + codContrato.ToString();

            return _db.GerarTabela(sql, "dsItensAtendidos");
        }

        /// <summary>
        /// Método de recuperação dos dados do contrato.
        /// </summary>
        private DataSet RetornaDadosContrato(int codContrato)
        {
            // Quantidade and ValorUnitario start as 0.00 placeholders and are overwritten below
            // with the grouped figures of the delivered items when any exist.
            string sql = " Select cont.Cod,";
            sql += " cont.CodEmpresas, ";
            sql += " cont.CodClientes, ";
            sql += " isnull(cont.DataInicio,'') as DataInicial,";
            sql += " isnull(cont.DataFim,'') as DataFinal, ";
            sql += " isnull(cont.DataEmissao,'') as DataEmissao,";
            sql += " isnull(cont.Texto,'') as Texto,";
            sql += " isnull(cont.ValorFaturamento,0) as ValorMensal, ";
            sql += " isnull(cont.ValorContrato,0) as Valor, ";
            sql += " 0.00 as Quantidade,";
            sql += " 0.00 as ValorUnitario";
            sql += " From TAB_Contratos cont";
            sql += " where Cod   = " + codContrato.ToString();

            DataTable dtContratos = _db.GerarTabela(sql, "dsContrato");

            // Groups all attended items of the contract into one result: the total quantity and
            // the average unit value, the sum of the items' line totals (Valor) over that quantity.
            // Items (2, 20.00) and (3, 60.00) give 5 and (20 + 60) / 5 = 16.00. A total quantity
            // of 0 yields an average of 0 instead of a division.
            var queryitensAtendidos = from itens in _db.TAB_ContratosItensAtendidos
                                      where itens.CodContratos == codContrato
                                      group itens by itens.CodContratos into itensAgrupados
                                      select new MV_ContratoItensAtendidos
                                      {
                                          Quantidade = itensAgrupados.Sum(x => x.Quantidade),
                                          ValorMedio = (itensAgrupados.Sum(x => x.Quantidade) == 0 ? 0 : itensAgrupados.Sum(x => x.Valor) / itensAgrupados.Sum(x => x.Quantidade))
                                      };

            // FirstOrDefault gives null when the contract has no delivered items, and in that case
            // the 0.00 placeholders stay in place.
            var ItensAtendidos = queryitensAtendidos.FirstOrDefault();

            // Columns for the spelled-out values are added before any row is filled, so the table
            // has the same shape whether or not data was found.
            dtContratos.Columns.Add("DataInicialExtenso", typeof(string));
            dtContratos.Columns.Add("DataEmissaoExtenso", typeof(string));
            dtContratos.Columns.Add("ValorMensalExtenso", typeof(string));
            dtContratos.Columns.Add("ValorExtenso", typeof(string));
            if (ItensAtendidos != null)
            {
                dtContratos.Rows[0]["Quantidade"] = ItensAtendidos.Quantidade;
                dtContratos.Rows[0]["ValorUnitario"] = ItensAtendidos.ValorMedio;
            }

            if (dtContratos.Rows.Count > 0)
            {
                // Dates are formatted, parsed back and written out in words, and the two money
                // values are written out in words. Both feed the _Extenso tags.
                dtContratos.Rows[0]["DataInicialExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(FormatHelper.Data(dtContratos.Rows[0]["DataInicial"].ToString())));
                dtContratos.Rows[0]["DataEmissaoExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(FormatHelper.Data(dtContratos.Rows[0]["DataEmissao"].ToString())));
                dtContratos.Rows[0]["ValorMensalExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(dtContratos.Rows[0]["ValorMensal"].ToString()));
                dtContratos.Rows[0]["ValorExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(dtContratos.Rows[0]["Valor"].ToString()));
            }
            else
            {
                dtContratos.Rows[0]["DataInicialExtenso"] = string.Empty;
                dtContratos.Rows[0]["DataEmissaoExtenso"] = string.Empty;
                dtContratos.Rows[0]["ValorMensalExtenso"] = string.Empty;
                dtContratos.Rows[0]["ValorExtenso"] = string.Empty;
            }

            // Table order and names here are what TrocaTagsDadosContrato and the report file look
            // up: dsContrato, dsEmpresa, dsClientes and dsItensAtendidos.
            DataSet ds = new DataSet();
            ds.Tables.Add(dtContratos);
            ds.Tables.Add(RetornaDadosEmpresa(dtContratos.Rows[0].Field<int>("CodEmpresas")));
            // Inscription 0 is passed, so a contract always prints the client's own address.
            ds.Tables.Add(RetornaDadosClientes(dtContratos.Rows[0].Field<int>("CodClientes"), 0));
            ds.Tables.Add(RetornaDadosItensAtendidos(ConversorHelper.Int(dtContratos.Rows[0].Field<int>("Cod"))));
            return ds;
        }

        /// <summary>
        /// Método para recuperar os dados da tabela de campos específicos
        /// </summary>
        private DataTable RetornaDadosCamposEspecificos(int codCPR)
        {
            #region Dados de Campos Específicos

            // Custom fields filled in for one CPR, with the field's description, the stored value
            // and its type. The inner join with the configurator keeps only fields that have a
            // configurator row.
            string sql = "Select esp.DescricaoCampo,  ";
            sql += " cprEsp.Valor, ";
            sql += " esp.TipoCampo ";
            sql += " From TAB_CamposEspecificos esp ";
            sql += " Inner Join TAB_CamposEspecificosConfigurador cf on cf.Cod = esp.CodCamposEspecificosConfigurador ";
            sql += " Inner Join TAB_ContratosGraosCPRCamposEspecificos cprEsp on cprEsp.CodCamposEspecificos = esp.Cod ";
            sql += " Where CodContratosGraosCPR = " + codCPR.ToString();

            DataTable dtCamposEspecificos = _db.GerarTabela(sql, "dsCamposEspecificos");

            #endregion Dados de Campos Específicos

            return dtCamposEspecificos;
        }

        /// <summary>
        /// Método de recuperação dos dados do contrato.
        /// </summary>
        private DataSet RetornaDadosContratoGraosCPR(int codContratosGraosCPR, int codContratosGraosCPRBaixas = 0)
        {
            // Stored so that TrocaTagsDadosContratoGraosCPR, called later on this instance, knows
            // whether the settlement columns exist in the header table.
            _codContratosGraosCPRBaixa = codContratosGraosCPRBaixas;
            #region Dados de Cabeçalho

            // The isnull defaults keep the numeric code columns non-null, which the later
            // Field<int> reads need.
            string sql = "  Select isnull(cont.Safra, 0) as Safra, ";
            sql += " cont.Cod,";
            sql += " isnull(cont.CodClientes, 0) as CodClientes, ";
            sql += " isnull(cont.CodClientesInscricoes, 0) as CodClientesInscricoes, ";
            sql += " isnull(cont.CodEmpresas, 0) as CodEmpresas, ";
            sql += " isnull(cont.Quantidade, 0) as Quantidade, ";
            sql += " isnull(cont.CodProdutos, 0) as CodProdutos, ";
            sql += " isnull(cont.Observacao, '') as Observacao, ";
            sql += " isnull(cont.Data, '') as Data,";
            sql += " isnull(cont.DataVencimento, '') as DataVencimento,";
            sql += " isnull(cont.DataEntrega, '') as DataEntrega,";
            sql += " isnull(cont.ValorSaca, 0) as ValorSaca,";
            sql += " isnull(cont.ValorTotal, 0) as ValorTotal,";
            sql += " isnull(cont.ValorLiquido, 0) as ValorLiquido,";
            sql += " isnull(cont.AvalistaNome, '') as AvalistaNome,";
            sql += " isnull(cont.AvalistaRG, '') as AvalistaRG,";
            sql += " isnull(cont.AvalistaCPF, '') as AvalistaCPF,";
            sql += " isnull(cont.Testemunha1Nome, '') as Testemunha1Nome,";
            sql += " isnull(cont.Testemunha1CPF, '') as Testemunha1CPF,";
            sql += " isnull(cont.Testemunha2Nome, '') as Testemunha2Nome,";
            sql += " isnull(cont.Testemunha2CPF, '') as Testemunha2CPF,";
            sql += " isnull(cont.ConjugeNome, '') as ConjugeNome,";
            sql += " isnull(cont.ConjugeCPF, '') as ConjugeCPF,";
            sql += " isnull(cont.EmitenteNome, '') as EmitenteNome,";
            sql += " isnull(cont.EmitenteCPF, '') as EmitenteCPF,";
            sql += " isnull(cont.EmitenteEndereco, '') as EmitenteEndereco,";
            sql += " isnull(cont.CidadeCartorio, '') as CidadeCartorio,";
            sql += " isnull(cont.Matricula, '') as Matricula,";
            sql += " isnull(cont.TipoFrete, 0) as TipoFrete, ";
            sql += " isnull(cont.ObservacaoAdicional,'') as ObservacaoAdicional, ";
            sql += " isnull(cont.Area, 0) as Area, ";
            sql += " isnull(cont.CodClientesCorretora, 0) as CodClientesCorretora, ";
            // Combined Funrural plus Senar amount for a single tag; both parts are also kept
            // separately.
            sql += " isnull(cont.ValorFunrural, 0) + isnull(cont.ValorSenar, 0) as ValorFunruralSenar, ";
            sql += " isnull(cont.ValorFunrural, 0) as ValorFunrural, ";
            sql += " isnull(cont.ValorSenar, 0) as ValorSenar, ";
            sql += " isnull(cont.ValorIMAFIR, 0) as ValorIMAFIR, ";
            sql += " isnull(cont.ValorFETHAB, 0) as ValorFETHAB, ";
            sql += " isnull(cont.ValorIAGRO, 0) as ValorIAGRO, ";
            sql += " isnull(cont.ValorFUNDEINFRA, 0) as ValorFUNDEINFRA, ";
            sql += " isnull(cont.DepositoBanco, '') as DepositoBanco, ";
            sql += " isnull(cont.DepositoAgencia, '') as DepositoAgencia, ";
            sql += " isnull(cont.DepositoConta, '') as DepositoConta, ";
            sql += " isnull(cont.DepositoChavePix, '') as DepositoChavePix, ";
            if (codContratosGraosCPRBaixas > 0)
            {
                // Settlement quantity and reason are selected only when a settlement code is
                // given, so these columns are missing otherwise.
                sql += " cprBaixa.Quantidade as QuantidadeBaixa, ";
                sql += " cprBaixa.Motivo as MotivoBaixa, ";
            }
            sql += " prod.Descricao as Produto, ";
            sql += " isnull(cult.Descricao, '') as TipoGrao ";
            sql += " From TAB_ContratosGraosCPR cont ";
            sql += " Inner Join TAB_Produtos prod on prod.Cod = cont.CodProdutos ";
            sql += " Left Outer Join TAB_CulturasTiposGrao cult on cult.Cod = cont.CodCulturasTiposGrao ";

            if (codContratosGraosCPRBaixas > 0)
            {
                // The inner join requires the settlement to belong to this CPR. A settlement code
                // from another CPR yields no header row.
                sql += " Inner Join TAB_ContratosGraosCPRBaixas cprBaixa on cont.Cod = cprBaixa.CodContratosGraosCPR And cprBaixa.Cod = " + codContratosGraosCPRBaixas.ToString();
            }

            sql += " Where cont.Cod = " + codContratosGraosCPR.ToString();

            DataTable dtContratosGraosCPR = _db.GerarTabela(sql, "dsContratoGraosCPR");

            // Derived text columns are added before filling, so the RDLC path sees them even when
            // they are left empty.
            dtContratosGraosCPR.Columns.Add("DataEmissaoExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataEmissaoDia", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataEmissaoMes", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataEmissaoAno", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataVencimentoExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataVencimentoDia", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataVencimentoMes", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataVencimentoAno", typeof(string));
            dtContratosGraosCPR.Columns.Add("DataEntregaExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("PrecoUnitarioExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("QuantidadeKGExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("QuantidadeSCExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("QuantidadeSC", typeof(string));
            dtContratosGraosCPR.Columns.Add("PesoSC", typeof(string));
            dtContratosGraosCPR.Columns.Add("ValorTotalExtenso", typeof(string));
            dtContratosGraosCPR.Columns.Add("ValorLiquidoExtenso", typeof(string));

            if (dtContratosGraosCPR.Rows.Count > 0)
            {
                // The emission date comes from the Data column. It is written out in words and
                // also split into day, month and year for separate tags.
                dtContratosGraosCPR.Rows[0]["DataEmissaoExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["Data"].ToString()));
                dtContratosGraosCPR.Rows[0]["DataEmissaoDia"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["Data"].ToString()).Day;
                dtContratosGraosCPR.Rows[0]["DataEmissaoMes"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["Data"].ToString()).Month;
                dtContratosGraosCPR.Rows[0]["DataEmissaoAno"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["Data"].ToString()).Year;

                dtContratosGraosCPR.Rows[0]["DataVencimentoExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["DataVencimento"].ToString()));
                dtContratosGraosCPR.Rows[0]["DataVencimentoDia"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["DataVencimento"].ToString()).Day;
                dtContratosGraosCPR.Rows[0]["DataVencimentoMes"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["DataVencimento"].ToString()).Month;
                dtContratosGraosCPR.Rows[0]["DataVencimentoAno"] = ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["DataVencimento"].ToString()).Year;

                dtContratosGraosCPR.Rows[0]["DataEntregaExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(dtContratosGraosCPR.Rows[0]["DataEntrega"].ToString()));
                dtContratosGraosCPR.Rows[0]["PrecoUnitarioExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(dtContratosGraosCPR.Rows[0]["ValorSaca"].ToString()), true);
                dtContratosGraosCPR.Rows[0]["QuantidadeKGExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(dtContratosGraosCPR.Rows[0]["Quantidade"].ToString()));

                // The CPFs are formatted in the table itself so that the report path receives them
                // formatted. The HTML path passes these stored values through FormatHelper.CPF
                // again.
                dtContratosGraosCPR.Rows[0]["Testemunha1CPF"] = FormatHelper.CPF(dtContratosGraosCPR.Rows[0]["Testemunha1CPF"].ToString());
                dtContratosGraosCPR.Rows[0]["Testemunha2CPF"] = FormatHelper.CPF(dtContratosGraosCPR.Rows[0]["Testemunha2CPF"].ToString());
                dtContratosGraosCPR.Rows[0]["AvalistaCPF"] = FormatHelper.CPF(dtContratosGraosCPR.Rows[0]["AvalistaCPF"].ToString());
                dtContratosGraosCPR.Rows[0]["ConjugeCPF"] = FormatHelper.CPF(dtContratosGraosCPR.Rows[0]["ConjugeCPF"].ToString());
                dtContratosGraosCPR.Rows[0]["EmitenteCPF"] = FormatHelper.CPF(dtContratosGraosCPR.Rows[0]["EmitenteCPF"].ToString());

                int pesoSaco = 0;
                decimal quantidade = 0;

                // Bag weight of the product from Graos. The kilogram quantity, rounded to 2
                // places, is divided by it to get the number of bags.
                pesoSaco = new Graos(_db).PegaPesoSacoProduto(ConversorHelper.Int(dtContratosGraosCPR.Rows[0]["CodProdutos"]));
                dtContratosGraosCPR.Rows[0]["PesoSC"] = pesoSaco;
                quantidade = ConversorHelper.Round(dtContratosGraosCPR.Rows[0]["Quantidade"].ToString(), 2) / pesoSaco;

                // Tests whether the bag count is whole. For example, 60000 kg at 60 kg per bag
                // gives 1000, printed and spelled with no decimals; a count with a fraction uses 2
                // decimals.
                if (quantidade == ConversorHelper.Int(quantidade))
                {
                    dtContratosGraosCPR.Rows[0]["QuantidadeSC"] = FormatHelper.Valor(quantidade.ToString(), 0, 0);
                    dtContratosGraosCPR.Rows[0]["QuantidadeSCExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(FormatHelper.Valor(quantidade.ToString(), 0, 0)));
                }
                else
                {
                    dtContratosGraosCPR.Rows[0]["QuantidadeSC"] = FormatHelper.Valor(quantidade.ToString(), 2, 2);
                    dtContratosGraosCPR.Rows[0]["QuantidadeSCExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(FormatHelper.Valor(quantidade.ToString(), 2, 2)));
                }

                // Totals are formatted to 2 decimals before being parsed and spelled, so the words
                // match the printed amount.
                dtContratosGraosCPR.Rows[0]["ValorTotalExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(FormatHelper.Valor(dtContratosGraosCPR.Rows[0]["ValorTotal"].ToString(), 2, 2)), true);
                dtContratosGraosCPR.Rows[0]["ValorLiquidoExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(FormatHelper.Valor(dtContratosGraosCPR.Rows[0]["ValorLiquido"].ToString(), 2, 2)), true);
            }
            else
            {
                dtContratosGraosCPR.Rows[0]["DataEmissaoExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataEmissaoDia"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataEmissaoMes"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataEmissaoAno"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataVencimentoExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataVencimentoDia"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataVencimentoMes"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataVencimentoAno"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["DataEntregaExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["PrecoUnitarioExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["QuantidadeKGExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["QuantidadeSC"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["QuantidadeSCExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["ValorTotalExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["ValorLiquidoExtenso"] = string.Empty;
                dtContratosGraosCPR.Rows[0]["PesoSC"] = string.Empty;
            }

            #endregion Dados de Cabeçalho

            // Tables in the order and names used by TrocaTagsDadosContratoGraosCPR and the report:
            // header, dsEmpresa, dsClientes, dsCamposEspecificos and dsClientes_Corretora.
            DataSet ds = new DataSet();
            ds.Tables.Add(dtContratosGraosCPR);
            ds.Tables.Add(RetornaDadosEmpresa(dtContratosGraosCPR.Rows[0].Field<int>("CodEmpresas")));
            ds.Tables.Add(RetornaDadosClientes(dtContratosGraosCPR.Rows[0].Field<int>("CodClientes"), dtContratosGraosCPR.Rows[0].Field<int>("CodClientesInscricoes")));
            ds.Tables.Add(RetornaDadosCamposEspecificos(dtContratosGraosCPR.Rows[0].Field<int>("Cod")));
            // The broker is loaded as a client with suffix "Corretora". CodClientesCorretora
            // defaults to 0, and a code of zero leaves the client SQL empty.
            ds.Tables.Add(RetornaDadosClientes(dtContratosGraosCPR.Rows[0].Field<int>("CodClientesCorretora"), 0, "Corretora"));

            return ds;
        }

        /// <summary>
        /// Power-of-attorney data for the principal and the authorized client. The tables are added
        /// only when the record exists, so an unknown code gives an empty DataSet.
        /// </summary>
        private DataSet RetornaDadosProcuracao(int cod)
        {
            string sql = " Select pro.Cod,";
            sql += " pro.CodClientes, ";
            sql += " pro.CodClientesAutorizado, ";
            sql += " isnull(pro.DataValidade,'') as DataValidade, ";
            sql += " isnull(pro.DataEmissao, '') as DataEmissao ";
            sql += " From TAB_ClientesProcuracoes pro ";
            sql += " Where pro.Cod = " + cod.ToString();

            DataTable dtProcuracao = _db.GerarTabela(sql, "dsProcuracao");

            DataSet ds = new DataSet();
            #region Clientes Procurador

            // When no row is found nothing is added, and TrocaTagsDadosProcuracao then finds no
            // dsProcuracao table and replaces nothing.
            if (dtProcuracao.Rows.Count > 0)
            {
                ds.Tables.Add(dtProcuracao);
                ds.Tables.Add(RetornaDadosClientes(dtProcuracao.Rows[0].Field<int>("CodClientes"), 0, ""));
                // The authorized person goes into dsClientes_Autorizado, matched by the
                // "_Autorizado" tag suffix when the tags are replaced.
                ds.Tables.Add(RetornaDadosClientes(dtProcuracao.Rows[0].Field<int>("CodClientesAutorizado"), 0, "Autorizado"));
            }

            #endregion Clientes Procurador

            return ds;
        }

        /// <summary>
        /// Order header with the due date also split into day, month and year in SQL. The items and
        /// totals are computed later, in TrocaTagsDadosPedido.
        /// </summary>
        private DataSet RetornaDadosPedido(int codPedido)
        {
            string sql = " Select ped.Cod CodPedido,";
            sql += " ISNULL(ped.CodClientes, 0) CodClientes,";
            sql += " ISNULL(ped.CodClientesInscricoes, 0) CodClientesInscricoes, ";
            sql += " ISNULL(ped.CodEmpresas, 0) CodEmpresas,";
            sql += " ISNULL(ped.Numero,0) Numero, ";
            sql += " ISNULL(ped.NumeroOrigem,'') NumeroOrigem,";
            sql += " ped.Descontos, ";
            sql += " isnull(ped.DescontoPercentual,0) as DescontoPercentual, ";
            sql += " ped.Acrescimos, ";
            sql += " ped.ValorFrete, ";
            sql += " ped.Data,";
            sql += " ped.Vencimento as DataVencimento,";
            sql += " day(ped.Vencimento) as DiaVencimento,";
            sql += " month(ped.Vencimento) as MesVencimento,";
            sql += " year(ped.Vencimento) as AnoVencimento,";
            sql += " ISNULL(n.Descricao,'') NaturezaOperacao,";
            sql += " ISNULL(f.Descricao,'') Vendedor,";
            sql += " ISNULL(ped.Observacoes,'') Observacoes";
            sql += " From TAB_Pedidos ped";
            sql += " Left Outer Join TAB_NaturezaOperacao n On n.Cod=ped.CodNaturezaOperacao";
            sql += " Left Outer Join TAB_Funcionarios f On f.Cod=ped.CodFuncionarios";
            sql += " where ped.Cod = " + codPedido.ToString();

            DataTable dtPedido = _db.GerarTabela(sql, "dsPedidos");

            DataSet ds = new DataSet();

            ds.Tables.Add(dtPedido);
            // Rows[0] is read directly, so a missing order cannot get past this point.
            ds.Tables.Add(RetornaDadosEmpresa(dtPedido.Rows[0].Field<int>("CodEmpresas")));
            // Unlike contracts, orders pass their inscription code, so the client address can come
            // from that inscription.
            ds.Tables.Add(RetornaDadosClientes(dtPedido.Rows[0].Field<int>("CodClientes"), dtPedido.Rows[0].Field<int>("CodClientesInscricoes")));

            return ds;
        }

        /// <summary>
        /// Builds every table needed by the note document: payments, items, client, guarantor,
        /// company, delivered items and the note itself. Only the note table is added when the note
        /// does not exist.
        /// </summary>
        private DataSet RetornaDadosDocumentoAuxiliarNota(int codDocumentoAuxiliarNota)
        {
            DataSet ds = new DataSet();

            #region Dados Notas

            string sql = " SELECT ";
            sql += " nt.NumeroNota,";
            sql += " nt.DataEmissao,";
            sql += " nt.CodClientes,";
            sql += " nt.CodCLientesInscricoes,";
            sql += " nt.CodEmpresas,";
            sql += " ISNULL(n.Descricao,'') NaturezaOperacao,";
            sql += " ISNULL(nt.ValorContabil,0) ValorContabil, ";
            sql += " ISNULL(nt.MensagensAdicionais,'') MensagemAdicional, ";
            sql += " ISNULL(CodContratos,0) CodContratos ";
            sql += " FROM TAB_Notas as nt";
            sql += " INNER JOIN TAB_NaturezaOperacao n On n.Cod=nt.CodNaturezaOperacao";
            sql += " Where nt.cod = " + codDocumentoAuxiliarNota.ToString();

            DataTable dtNota = _db.GerarTabela(sql, "dsDocumentoAuxiliarNota");
            // Added before the row check, so the column exists even when the note is not found.
            dtNota.Columns.Add("DataEmissaoExtenso", typeof(string));

            if (dtNota.Rows.Count > 0)
            {
                dtNota.Rows[0]["DataEmissaoExtenso"] = DateHelper.ObterDataPorExtenso(ConversorHelper.Date(dtNota.Rows[0]["DataEmissao"].ToString()));
            }

            #endregion Dados Notas

            if (dtNota.Rows.Count > 0)
            {
                DataRow dr = dtNota.Rows[0];
                // Looks up the first guarantor record for the note's client with PegaCampo. That
                // code feeds the guarantor table built below.
                int codClientesAvalistas = ConversorHelper.Int(_db.PegaCampo("", "CodClientesAvalistas", "", "", "Cod", "Select top 1 CodClientesAvalistas from TAB_ClientesAvalistas where CodClientes = " + ConversorHelper.Int(dr["CodClientes"]).ToString()));

                #region Dados de Pagamentos

                // The payment type codes 1 to 8 are turned into labels in SQL. Any other code
                // gives a NULL label, which prints as empty text.
                string sqlNotasFormasPagamento = " Select cod, ";
                sqlNotasFormasPagamento += " case ";
                sqlNotasFormasPagamento += "   when tipo = 1 then 'Dinheiro' ";
                sqlNotasFormasPagamento += "   when tipo = 2 then 'Cheque' ";
                sqlNotasFormasPagamento += "   when tipo = 3 then 'Cartão' ";
                sqlNotasFormasPagamento += "   when tipo = 4 then 'Boleto' ";
                sqlNotasFormasPagamento += "   when tipo = 5 then 'A Prazo' ";
                sqlNotasFormasPagamento += "   when tipo = 6 then 'Créditos' ";
                sqlNotasFormasPagamento += "   when tipo = 7 then 'Devoluções' ";
                sqlNotasFormasPagamento += "   when tipo = 8 then 'Vale Presente' ";
                sqlNotasFormasPagamento += " end FormaPagamento, ";
                sqlNotasFormasPagamento += " Tipo, ";
                sqlNotasFormasPagamento += " Data,";
                sqlNotasFormasPagamento += " isnull(Valor,0) Valor ";
                sqlNotasFormasPagamento += " from TAB_NotasFormasPagamento ";
                sqlNotasFormasPagamento += " Where codNotas = " + codDocumentoAuxiliarNota.ToString();
                DataTable dtNotasFormasPagamento = _db.GerarTabela(sqlNotasFormasPagamento, "dsFormasPagamento");

                // The payment summary columns are added to the note table only when the note
                // exists, next to the fields filled below.
                dtNotasFormasPagamento.Columns.Add("ValorExtenso", typeof(string));
                dtNota.Columns.Add("NumeroParcelas", typeof(int));
                dtNota.Columns.Add("ValorEntrada", typeof(decimal));
                dtNota.Columns.Add("ValorPrazoBoletos", typeof(decimal));
                dtNota.Columns.Add("ValorPrestacao", typeof(decimal));
                dtNota.Columns.Add("VencimentoPrimeiraPrestacao", typeof(DateTime));
                dtNota.Columns.Add("VencimentoUltimaPrestacao", typeof(DateTime));
                dtNota.Columns.Add("ValorExtenso", typeof(string));

                if (dtNotasFormasPagamento.Rows.Count > 0)
                {
                    // Types 4 and 5 count as installments and type 1 as the down payment. For
                    // example, rows Dinheiro 100, Boleto 200 and Boleto 200 give NumeroParcelas 2,
                    // ValorEntrada 100 and ValorPrazoBoletos 400.
                    dtNota.Rows[0]["NumeroParcelas"] = ConversorHelper.Int(dtNotasFormasPagamento.Compute("count(cod)", "Tipo = 4 or Tipo = 5 "));
                    dtNota.Rows[0]["ValorEntrada"] = FormatHelper.Valor(ConversorHelper.Decimal(dtNotasFormasPagamento.Compute("Sum(Valor)", "Tipo = 1")), 2, 2);
                    dtNota.Rows[0]["ValorPrazoBoletos"] = FormatHelper.Valor(ConversorHelper.Decimal(dtNotasFormasPagamento.Compute("Sum(Valor)", "Tipo = 4 or Tipo = 5 ")), 2, 2);
                    // The installment amount is the value of the installment with the lowest Cod.
                    // Tipo is read as byte, so the column must come back as tinyint for
                    // Field<byte> to succeed.
                    dtNota.Rows[0]["ValorPrestacao"] = dtNotasFormasPagamento.AsEnumerable().Where(x => x.Field<byte>("Tipo") == 4
                                                                                                    || x.Field<byte>("Tipo") == 5).OrderBy(x => x.Field<int>("Cod")).Select(x => x.Field<decimal>("Valor")).FirstOrDefault();
                    // First and last installment due dates by Data. With no installments,
                    // FirstOrDefault returns default(DateTime), which is DateTime.MinValue, and
                    // the tag step prints that as blank.
                    dtNota.Rows[0]["VencimentoPrimeiraPrestacao"] = dtNotasFormasPagamento.AsEnumerable().Where(x => x.Field<byte>("Tipo") == 4
                                                                                                    || x.Field<byte>("Tipo") == 5).OrderBy(x => x.Field<DateTime>("Data")).Select(x => x.Field<DateTime>("Data")).FirstOrDefault();
                    dtNota.Rows[0]["VencimentoUltimaPrestacao"] = dtNotasFormasPagamento.AsEnumerable().Where(x => x.Field<byte>("Tipo") == 4
                                                                                                    || x.Field<byte>("Tipo") == 5).OrderByDescending(x => x.Field<DateTime>("Data")).Select(x => x.Field<DateTime>("Data")).FirstOrDefault();

                    // Only the first payment row gets its amount written out in words.
                    dtNotasFormasPagamento.Rows[0]["ValorExtenso"] = ConversorHelper.ValorExtenso(ConversorHelper.Decimal(dtNotasFormasPagamento.Rows[0]["Valor"].ToString()), true);
                }
                else
                {
                    // Zeros and MinValue stand for "no payments", and the tag step turns MinValue
                    // into an empty string.
                    dtNota.Rows[0]["NumeroParcelas"] = 0;
                    dtNota.Rows[0]["ValorEntrada"] = 0;
                    dtNota.Rows[0]["ValorPrazoBoletos"] = 0;
                    dtNota.Rows[0]["ValorPrestacao"] = 0;
                    dtNota.Rows[0]["VencimentoPrimeiraPrestacao"] = DateTime.MinValue;
                    dtNota.Rows[0]["VencimentoUltimaPrestacao"] = DateTime.MinValue;
                    dtNota.Rows[0]["ValorExtenso"] = string.Empty;
                }

                #endregion Dados de Pagamentos

                ds.Tables.Add(dtNotasFormasPagamento);

                #region Dados Itens da Nota

                // The item total adds freight, ST, FCP ST, IPI, surcharge and expenses, and
                // subtracts discount and rebate. NFS notes also subtract the retained taxes. For
                // example, 100 + 10 freight + 5 IPI − 15 discount = 100, and with 2 of retained
                // ISS on an NFS the total is 98.
                string sqlItens = " Select p.Cod as CodProdutos, ";
                // An empty item description is turned into NULL by nullif, so the product's own
                // description is used instead.
                sqlItens += " isnull(nullif(it.DescricaoProduto, ''), p.Descricao) ProdutoDescricao, ";
                sqlItens += " isnull(it.ValorUnitario,0) ValorUnitario, ";
                sqlItens += " isnull(it.QuantidadeLiquida,0) QuantidadeLiquida, ";
                sqlItens += " (isnull(it.valorTotal,0) + isnull(it.ValorFrete,0)  +";
                sqlItens += " isnull(it.ValorSubstituicaoTributaria,0) + isnull(it.ValorFCPST,0) +";
                sqlItens += " isnull(it.ValorIPI,0) + isnull(it.ValorAcrescimo,0) - isnull(it.ValorDesconto,0) +";
                sqlItens += " isnull(it.ValorDespesas,0) - isnull(it.ValorAbatimento,0))  ";
                sqlItens += " - (CASE WHEN nt.Modelo = 'NFS' ";
                sqlItens += "         THEN ISNULL(it.ValorRetISSQN, 0) + ISNULL(it.ValorIRRF, 0) + ISNULL(it.ValorCSLL, 0) + ";
                sqlItens += "              ISNULL(it.ValorINSS, 0) + ISNULL(it.ValorPisRetencao, 0) + ISNULL(it.ValorCofinsRetencao, 0) ";
                sqlItens += "    ELSE 0 END) ";
                sqlItens += " as ValorTotal, ";
                sqlItens += " isnull(it.ObservacoesNF,'') ObservacoesNF ";
                sqlItens += " from TAB_NotasItens it";
                sqlItens += " Inner Join TAB_Notas nt on nt.cod = it.Codnotas ";
                sqlItens += " inner join tab_produtos p on p.Cod = it.CodProdutos";
                sqlItens += " where it.CodNotas = " + codDocumentoAuxiliarNota.ToString();
                DataTable dtItens = _db.GerarTabela(sqlItens, "dsItensNota");
                #endregion

                ds.Tables.Add(dtItens);

                #region Dados do Cliente
                // The note's own inscription code is passed, so the client address may come from
                // that inscription.
                ds.Tables.Add(RetornaDadosClientes(ConversorHelper.Int(dr["CodClientes"]), ConversorHelper.Int(dr["CodCLientesInscricoes"])));
                #endregion

                #region Dados do Avalista
                // The guarantor becomes dsClientes_Avalista and is filled through the "_Avalista"
                // tag suffix.
                ds.Tables.Add(RetornaDadosClientes(codClientesAvalistas, 0, "Avalista"));
                #endregion

                #region Dados da Empresa
                ds.Tables.Add(RetornaDadosEmpresa(ConversorHelper.Int(dr["CodEmpresas"])));
                #endregion

                #region Dados Itens Atendidos
                // Delivered items of the contract linked to the note. CodContratos defaults to 0
                // when the note has none.
                ds.Tables.Add(RetornaDadosItensAtendidos(ConversorHelper.Int(dr["CodContratos"])));
                #endregion
            }
            // The note table is added last and in every case, so callers can always look up
            // dsDocumentoAuxiliarNota.
            ds.Tables.Add(dtNota);
            return ds;
        }

        /// <summary>
        /// Método para trocar as tags dos dados do cliente
        /// </summary>
        private void TrocaTagsDadosClientes(DataTable dtClientes, string sufixo = "")
        {
            // The tag suffix goes just before the closing bracket. For example, sufixo "_Avalista"
            // targets "[cli_Nome_Avalista]". An empty table blanks the tags so the placeholders do
            // not remain in the output.
            if (dtClientes.Rows.Count > 0)
            {
                DataRow drCli = dtClientes.Rows[0];

                // Prefers the inscription's number and falls back to the IE stored on the client
                // when the inscription one is empty.
                string ie;
                if (drCli["IE"].ToString() == "")
                {
                    ie = drCli["CliIE"].ToString();
                }
                else
                {
                    ie = drCli["IE"].ToString();
                }

                TrocaTag("[cli_Codigo" + sufixo + "]", drCli["CodCliente"].ToString());
                TrocaTag("[cli_Nome" + sufixo + "]", drCli["NomeCliente"].ToString());
                TrocaTag("[cli_NomeFantasia" + sufixo + "]", drCli["NomeFantasia"].ToString());
                TrocaTag("[cli_Endereco" + sufixo + "]", drCli["EnderecoCliente"].ToString());
                TrocaTag("[cli_Bairro" + sufixo + "]", drCli["BairroCliente"].ToString());
                TrocaTag("[cli_CEP" + sufixo + "]", drCli["CEPCliente"].ToString());
                TrocaTag("[cli_Cidade" + sufixo + "]", drCli["CidadeCliente"].ToString());
                TrocaTag("[cli_UF" + sufixo + "]", drCli["UFCidadeCliente"].ToString());
                TrocaTag("[cli_CPF" + sufixo + "]", drCli["CPFCliente"].ToString());
                TrocaTag("[cli_RG" + sufixo + "]", drCli["RGCliente"].ToString());
                TrocaTag("[cli_Email" + sufixo + "]", drCli["EmailCliente"].ToString());
                TrocaTag("[cli_Telefone" + sufixo + "]", drCli["TelefoneCliente"].ToString());
                TrocaTag("[cli_Telefones" + sufixo + "]", drCli["TelefonesClientes"].ToString());
                TrocaTag("[cli_Categoria" + sufixo + "]", drCli["Categoria"].ToString());
                TrocaTag("[cli_Profissao" + sufixo + "]", drCli["Profissao"].ToString());
                // The stored numeric marital status is converted to the EstadoCivil enum and its
                // description is printed.
                TrocaTag("[cli_EstadoCivil" + sufixo + "]", EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<EstadoCivil>(drCli["EstadoCivil"].ToString()), true));

                TrocaTag("[cli_Codigo" + sufixo + "]", drCli["CodCliente"].ToString());
                TrocaTag("[cli_CPFCNPJ" + sufixo + "]", drCli["CPFCNPJCliente"].ToString());
                TrocaTag("[cli_InscricaoEstadual" + sufixo + "]", ie);
                TrocaTag("[cli_Tipo" + sufixo + "]", drCli["Tipo"].ToString());
                TrocaTag("[cli_DataNascimento" + sufixo + "]", FormatHelper.Data(drCli["DataNascimento"].ToString()));
                TrocaTag("[cli_DataNascimentoExtenso" + sufixo + "]", drCli["DataNascimentoExtenso"].ToString());
            }
            else
            {
                // With no client row the same tags are replaced with empty strings, along with the
                // bank and Pix tags.
                TrocaTag("[cli_Codigo" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Nome" + sufixo + "]", string.Empty);
                TrocaTag("[cli_NomeFantasia" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Endereco" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Bairro" + sufixo + "]", string.Empty);
                TrocaTag("[cli_CEP" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Cidade" + sufixo + "]", string.Empty);
                TrocaTag("[cli_UF" + sufixo + "]", string.Empty);
                TrocaTag("[cli_CPF" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Categoria" + sufixo + "]", string.Empty);
                TrocaTag("[cli_RG" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Email" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Telefone" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Profissao" + sufixo + "]", string.Empty);
                TrocaTag("[cli_EstadoCivil" + sufixo + "]", string.Empty);

                TrocaTag("[cli_Codigo" + sufixo + "]", string.Empty);
                TrocaTag("[cli_CPFCNPJ" + sufixo + "]", string.Empty);
                TrocaTag("[cli_InscricaoEstadual" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Tipo" + sufixo + "]", string.Empty);
                TrocaTag("[cli_DataNascimento" + sufixo + "]", string.Empty);
                TrocaTag("[cli_DataNascimentoExtenso" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Banco" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Agencia" + sufixo + "]", string.Empty);
                TrocaTag("[cli_Conta" + sufixo + "]", string.Empty);
                TrocaTag("[cli_ChavePix" + sufixo + "]", string.Empty);
            }
        }

        /// <summary>
        /// Método para trocar a tag dos dados da empresa.
        /// </summary>
        private void TrocaTagsDadosEmpresa(DataTable dtEmpresa)
        {
            // Reads the first row without checking, so the company query must have returned a row.
            // The CNPJ is formatted here rather than in the query.
            DataRow drEmp = dtEmpresa.Rows[0];

            TrocaTag("[emp_Endereco]", drEmp["Endereco"].ToString());
            TrocaTag("[emp_Bairro]", drEmp["Bairro"].ToString());
            TrocaTag("[emp_CEP]", drEmp["CEP"].ToString());
            TrocaTag("[emp_Telefone]", drEmp["Telefone"].ToString());
            TrocaTag("[emp_RazaoSocial]", drEmp["RazaoSocial"].ToString());
            TrocaTag("[emp_CNPJ]", FormatHelper.CNPJ(drEmp["CNPJ"].ToString()));
            TrocaTag("[emp_Cidade]", drEmp["Cidade"].ToString());
            TrocaTag("[emp_UF]", drEmp["UF"].ToString());
            TrocaTag("[emp_IE]", drEmp["InscricaoEstadual"].ToString());
        }

        /// <summary>
        /// Método para estruturar a tabela de itens atendidos no contrato
        /// </summary>
        private void TrocaTagsDadosItensAtendidos(DataTable dtItensAtendidos, bool contrato = false)
        {
            // Builds an HTML table that replaces "[contrato_ItensAtendidos]". With contrato set,
            // quantity and unit value are followed by serial number, note number, date and notes;
            // otherwise quantity, unit value and total are shown. With no rows the tag stays in
            // the template.
            if (dtItensAtendidos.Rows.Count > 0)
            {
                string res = string.Empty;
                res += "<table border='1' cellpadding='6' cellspacing='1' style='width:100%' >";
                res += "  <thead>";
                res += "    <tr>";
                res += "        <th  scope = 'col' colspan='2'> Produto</th>";

                if (!contrato)
                {
                    res += "        <th style='text-align: right' scope = 'col'>Quantidade</th>";
                    res += "        <th style='text-align: right' scope = 'col'>Valor Unitário</th>";
                    res += "        <th style='text-align: right' scope = 'col'>Valor Total</th>";
                }
                else
                {
                    res += "        <th style='text-align: right' scope = 'col' colspan='2'>Quantidade</th>";
                    res += "        <th style='text-align: right' scope = 'col' colspan='2'>Valor Unitário</th>";
                    res += "        <th scope = 'col' colspan='2'>Nº Série</th>";
                    res += "        <th scope = 'col' colspan='2'>Nota Fiscal</th>";
                    res += "        <th scope = 'col' colspan='2'>Data</th>";
                    res += "        <th scope = 'col' colspan='2'>Observação</th>";
                }

                res += "    </tr>";
                res += "  </thead>";
                res += "  <tbody>";
                foreach (DataRow dr in dtItensAtendidos.Rows)
                {
                    res += "    <tr>";
                    // Database text is concatenated into the HTML as it is, without encoding.
                    res += "        <td colspan='2'>" + dr["ProdutoDescricao"].ToString() + "</td>";
                    if (!contrato)
                    {
                        res += "        <td style='text-align: right;' > " + FormatHelper.Valor(dr["Quantidade"].ToString(), 2, 2) + "</td>";
                        res += "        <td style='text-align: right'>" + FormatHelper.Valor(dr["ValorUnitario"].ToString(), 2, 2) + "</td>";
                        res += "        <td style='text-align: right'>" + FormatHelper.Valor(dr["ValorTotal"].ToString(), 2, 2) + "</td>";
                    }
                    else
                    {
                        res += "        <td style='text-align: right;' colspan='2'>" + FormatHelper.Valor(dr["Quantidade"].ToString(), 2, 2) + "</td>";
                        res += "        <td style='text-align: right' colspan='2'>" + FormatHelper.Valor(dr["ValorUnitario"].ToString(), 2, 2) + "</td>";
                        res += "        <td colspan='2'>" + dr["NumeroSerie"].ToString() + "</td>";
                        res += "        <td colspan='2'>" + dr["NumeroNota"].ToString() + "</td>";
                        // The note date is printed as dd/MM/yyyy after going through
                        // ConversorHelper.Date.
                        res += "        <td colspan='2'>" + ConversorHelper.Date(dr["DataNota"]).ToString("dd/MM/yyyy") + "</td>";
                        res += "        <td colspan='2'>" + dr["Observacoes"].ToString() + "</td>";
                    }
                    res += "    </tr>";
                }
                res += "  </tbody>";
                res += "</table>";

                TrocaTag("[contrato_ItensAtendidos]", res);
            }
        }

        /// <summary>
        /// Método para trocar as tags dos dados do contrato
        /// </summary>
        private void TrocaTagsDadosContrato(DataSet dsContrato)
        {
            #region Dados de Cabeçalho

            // Expects the tables built by RetornaDadosContrato, with the header row at index 0.
            DataTable dtContrato = dsContrato.Tables["dsContrato"];
            DataRow drContrato = dtContrato.Rows[0];

            // A date that ConversorHelper.Date turns into DateTime.MinValue prints as blank, both
            // the tag and its written-out form.
            if (ConversorHelper.Date(drContrato["DataInicial"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[DataInicial]", FormatHelper.Data(drContrato["DataInicial"].ToString()));
                TrocaTag("[DataInicial_Extenso]", drContrato["DataInicialExtenso"].ToString());
            }
            else
            {
                TrocaTag("[DataInicial]", string.Empty);
                TrocaTag("[DataInicial_Extenso]", string.Empty);
            }

            if (ConversorHelper.Date(drContrato["DataFinal"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[DataFinal]", FormatHelper.Data(drContrato["DataFinal"].ToString()));
            }
            else
            {
                TrocaTag("[DataFinal]", string.Empty);
            }

            if (ConversorHelper.Date(drContrato["DataEmissao"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[DataEmissao]", FormatHelper.Data(drContrato["DataEmissao"].ToString()));
                TrocaTag("[DataEmissaoExtenso]", drContrato["DataEmissaoExtenso"].ToString());
            }
            else
            {
                TrocaTag("[DataEmissao]", string.Empty);
                TrocaTag("[DataEmissaoExtenso]", string.Empty);
            }

            // Monetary values of zero or below print as blank rather than 0,00.
            if (ConversorHelper.Decimal(drContrato["ValorMensal"]) > 0)
            {
                TrocaTag("[ValorMensal]", FormatHelper.Valor(drContrato["ValorMensal"].ToString(), 2, 2));
                TrocaTag("[ValorMensal_Extenso]", drContrato["ValorMensalExtenso"].ToString());
            }
            else
            {
                TrocaTag("[ValorMensal]", string.Empty);
                TrocaTag("[ValorMensal_Extenso]", string.Empty);
            }

            if (ConversorHelper.Decimal(drContrato["Valor"]) > 0)
            {
                TrocaTag("[Valor]", FormatHelper.Valor(drContrato["Valor"].ToString(), 2, 2));
                TrocaTag("[Valor_Extenso]", drContrato["ValorExtenso"].ToString());
            }
            else
            {
                TrocaTag("[Valor]", string.Empty);
                TrocaTag("[Valor_Extenso]", string.Empty);
            }

            // Quantity and average unit value always print, using a formatted 0 when there are no
            // delivered items.
            if (ConversorHelper.Decimal(drContrato["Quantidade"]) > 0)
            {
                TrocaTag("[QuantidadeItensAtendidos]", FormatHelper.Valor(drContrato["Quantidade"].ToString(), 2, 2));
            }
            else
            {
                TrocaTag("[QuantidadeItensAtendidos]", FormatHelper.Valor(0, 2, 2));
            }

            if (ConversorHelper.Decimal(drContrato["ValorUnitario"]) > 0)
            {
                TrocaTag("[VlrUnitMedioItensAtendidos]", FormatHelper.Valor(drContrato["ValorUnitario"].ToString(), 2, 2));
            }
            else
            {
                TrocaTag("[VlrUnitMedioItensAtendidos]", FormatHelper.Valor(0, 2, 2));
            }

            // The contract's own text is inserted before the company and client tags are
            // processed, so tags written inside that text are also filled.
            TrocaTag("[Texto]", drContrato["Texto"].ToString());

            #endregion Dados de Cabeçalho

            #region Dados da Empresa

            TrocaTagsDadosEmpresa(dsContrato.Tables["dsEmpresa"]);

            #endregion Dados da Empresa

            #region Dados do Cliente

            TrocaTagsDadosClientes(dsContrato.Tables["dsClientes"]);

            #endregion Dados do Cliente

            // contrato is true, so the wider column layout with serial, note and date is used.
            TrocaTagsDadosItensAtendidos(dsContrato.Tables["dsItensAtendidos"], true);
        }

        /// <summary>
        /// Método para trocar as tags dos dados de campos específicos
        /// </summary>
        private void TrocaTagsDadosCamposEspecificos(DataTable dtCamposEspecificos)
        {
            #region Campos Específicos

            // Each custom field becomes a tag built from its description: accents are removed, and
            // dots and whitespace become underscores. For example, "Inscr. Rural" becomes
            // "[Inscr__Rural]", since the dot and the space each turn into one underscore.
            string nomeCampoEspecifico;
            string campoEspecificoValor;
            foreach (DataRow dr in dtCamposEspecificos.Rows)
            {
                nomeCampoEspecifico = dr["DescricaoCampo"].ToString();
                nomeCampoEspecifico = TextoHelper.RemoveAcentos(nomeCampoEspecifico).Replace(".", "_");
                nomeCampoEspecifico = Regex.Replace(nomeCampoEspecifico, @"\s", "_");
                // Type 3 stores a Cod from TAB_CamposEspecificosLista, and its description is
                // printed instead of the raw code. Every other type prints the stored value.
                if (ConversorHelper.Decimal(dr["TipoCampo"]) == 3)
                {
                    campoEspecificoValor = _db.PegaCampo("TAB_CamposEspecificosLista", "Descricao", "", "Where Cod = " + ConversorHelper.Int(dr["Valor"]).ToString(), "Cod", "");
                    TrocaTag("[" + nomeCampoEspecifico + "]", campoEspecificoValor);
                }
                else
                {
                    TrocaTag("[" + nomeCampoEspecifico + "]", dr["Valor"].ToString());
                }
            }

            #endregion Campos Específicos
        }

        /// <summary>
        /// Método para trocar as tags dos dados do contrato graos cpr
        /// </summary>
        private void TrocaTagsDadosContratoGraosCPR(DataSet dsContratoGraosCPR)
        {
            #region Dados de Cabeçalho

            // Must follow RetornaDadosContratoGraosCPR on the same instance, because the
            // settlement tags depend on the field that method sets.
            DataTable dtContratoGraosCPR = dsContratoGraosCPR.Tables["dsContratoGraosCPR"];
            DataRow drContratoGraosCPR = dtContratoGraosCPR.Rows[0];

            TrocaTag("[safra]", drContratoGraosCPR["Safra"].ToString());
            TrocaTag("[numero_cpr]", drContratoGraosCPR["Cod"].ToString());
            // The kilogram quantity prints with no decimals. The bag quantity was already
            // formatted when the table was built.
            TrocaTag("[Quantidade_KG]", FormatHelper.Valor(drContratoGraosCPR["Quantidade"].ToString(), 0, 0));
            TrocaTag("[Quantidade_KG_Extenso]", drContratoGraosCPR["QuantidadeKGExtenso"].ToString());
            TrocaTag("[Quantidade_SC]", drContratoGraosCPR["QuantidadeSC"].ToString());
            TrocaTag("[Quantidade_SC_Extenso]", drContratoGraosCPR["QuantidadeSCExtenso"].ToString());
            TrocaTag("[ValorTotal]", FormatHelper.Valor(drContratoGraosCPR["ValorTotal"].ToString(), 2, 2));
            TrocaTag("[ValorLiquido]", FormatHelper.Valor(drContratoGraosCPR["ValorLiquido"].ToString(), 2, 2));
            TrocaTag("[ValorTotal_Extenso]", drContratoGraosCPR["ValorTotalExtenso"].ToString());
            TrocaTag("[ValorLiquido_Extenso]", drContratoGraosCPR["ValorLiquidoExtenso"].ToString());
            TrocaTag("[Observacao]", drContratoGraosCPR["Observacao"].ToString());
            TrocaTag("[produto]", drContratoGraosCPR["Produto"].ToString());
            TrocaTag("[preco_unitario]", FormatHelper.Valor(drContratoGraosCPR["ValorSaca"].ToString(), 2, 8));
            TrocaTag("[preco_unitario_extenso]", drContratoGraosCPR["PrecoUnitarioExtenso"].ToString());
            TrocaTag("[ValorFunruralSenar]", FormatHelper.Valor(drContratoGraosCPR["ValorFunruralSenar"].ToString(), 2, 2));
            TrocaTag("[ValorFunrural]", FormatHelper.Valor(drContratoGraosCPR["ValorFunrural"].ToString(), 2, 2));
            TrocaTag("[ValorSenar]", FormatHelper.Valor(drContratoGraosCPR["ValorSenar"].ToString(), 2, 2));
            TrocaTag("[ValorIMAFIR]", FormatHelper.Valor(drContratoGraosCPR["ValorIMAFIR"].ToString(), 2, 2));
            TrocaTag("[ValorFETHAB]", FormatHelper.Valor(drContratoGraosCPR["ValorFETHAB"].ToString(), 2, 2));
            TrocaTag("[ValorIAGRO]", FormatHelper.Valor(drContratoGraosCPR["ValorIAGRO"].ToString(), 2, 2));
            TrocaTag("[ValorFUNDEINFRA]", FormatHelper.Valor(drContratoGraosCPR["ValorFUNDEINFRA"].ToString(), 2, 2));
            // The emission date is printed without the MinValue check used for the due and
            // delivery dates.
            TrocaTag("[dataEmissao]", FormatHelper.Data(ConversorHelper.Date(drContratoGraosCPR["Data"].ToString())));
            TrocaTag("[dataEmissao_Extenso]", drContratoGraosCPR["DataEmissaoExtenso"].ToString());
            TrocaTag("[dataEmissao_dia]", drContratoGraosCPR["DataEmissaoDia"].ToString());
            TrocaTag("[dataEmissao_mes]", drContratoGraosCPR["DataEmissaoMes"].ToString());
            TrocaTag("[dataEmissao_ano]", drContratoGraosCPR["DataEmissaoAno"].ToString());
            if (ConversorHelper.Date(drContratoGraosCPR["DataVencimento"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[dataVencimento]", FormatHelper.Data(ConversorHelper.Date(drContratoGraosCPR["DataVencimento"].ToString())));
                TrocaTag("[dataVencimento_Extenso]", drContratoGraosCPR["DataVencimentoExtenso"].ToString());
                TrocaTag("[dataVencimento_dia]", drContratoGraosCPR["DataVencimentoDia"].ToString());
                TrocaTag("[dataVencimento_mes]", drContratoGraosCPR["DataVencimentoMes"].ToString());
                TrocaTag("[dataVencimento_ano]", drContratoGraosCPR["DataVencimentoAno"].ToString());
            }
            else
            {
                TrocaTag("[dataVencimento]", string.Empty);
                TrocaTag("[dataVencimento_Extenso]", string.Empty);
                TrocaTag("[dataVencimento_dia]", string.Empty);
                TrocaTag("[dataVencimento_mes]", string.Empty);
                TrocaTag("[dataVencimento_ano]", string.Empty);
            }

            if (ConversorHelper.Date(drContratoGraosCPR["DataEntrega"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[dataEntrega]", FormatHelper.Data(ConversorHelper.Date(drContratoGraosCPR["DataEntrega"].ToString())));
                TrocaTag("[dataEntrega_Extenso]", drContratoGraosCPR["DataEntregaExtenso"].ToString());
            }
            else
            {
                TrocaTag("[dataEntrega]", string.Empty);
                TrocaTag("[dataEntrega_Extenso]", string.Empty);
            }

            #region Dados dos Campos Adicionais

            TrocaTag("[AvalistaNome]", drContratoGraosCPR["AvalistaNome"].ToString());
            TrocaTag("[AvalistaRG]", drContratoGraosCPR["AvalistaRG"].ToString());
            TrocaTag("[AvalistaCPF]", FormatHelper.CPF(drContratoGraosCPR["AvalistaCPF"].ToString()));

            TrocaTag("[Testemunha1Nome]", drContratoGraosCPR["Testemunha1Nome"].ToString());
            TrocaTag("[Testemunha2Nome]", drContratoGraosCPR["Testemunha2Nome"].ToString());
            TrocaTag("[Testemunha1CPF]", FormatHelper.CPF(drContratoGraosCPR["Testemunha1CPF"].ToString()));
            TrocaTag("[Testemunha2CPF]", FormatHelper.CPF(drContratoGraosCPR["Testemunha2CPF"].ToString()));

            TrocaTag("[ConjugeNome]", drContratoGraosCPR["ConjugeNome"].ToString());
            TrocaTag("[ConjugeCPF]", FormatHelper.CPF(drContratoGraosCPR["ConjugeCPF"].ToString()));

            TrocaTag("[EmitenteNome]", drContratoGraosCPR["EmitenteNome"].ToString());
            TrocaTag("[EmitenteCPF]", FormatHelper.CPF(drContratoGraosCPR["EmitenteCPF"].ToString()));

            TrocaTag("[EmitenteEndereco]", drContratoGraosCPR["EmitenteEndereco"].ToString());

            TrocaTag("[CidadeCartorio]", drContratoGraosCPR["CidadeCartorio"].ToString());
            TrocaTag("[Matricula]", drContratoGraosCPR["Matricula"].ToString());

            TrocaTag("[ObservacaoAdicional]", drContratoGraosCPR["ObservacaoAdicional"].ToString());

            //deve conter 1 - Entrega Por conta do Vendedor, 2 - E por conta do comprador.
            if (ConversorHelper.Int(drContratoGraosCPR["TipoFrete"]) == 1)
            {
                TrocaTag("[TipoFrete]", "Por conta do vendedor");
            }
            else
            {
                // Any value other than 1, including the 0 default from isnull, prints as charged
                // to the buyer.
                TrocaTag("[TipoFrete]", "Por conta do comprador");
            }

            if (drContratoGraosCPR["Area"].ToString() != null)
                TrocaTag("[Area]", FormatHelper.Valor(drContratoGraosCPR["Area"].ToString(), 2, 2));

            // Settlement tags are filled only when a settlement code was given. Otherwise those
            // tags stay in the template, since their columns were not selected.
            if (_codContratosGraosCPRBaixa > 0)
            {
                TrocaTag("[BaixaQuantidadeBaixar]", drContratoGraosCPR["QuantidadeBaixa"].ToString());
                TrocaTag("[BaixaMotivo]", drContratoGraosCPR["MotivoBaixa"].ToString());
            }

            TrocaTag("[TipoGrao]", drContratoGraosCPR["TipoGrao"].ToString());

            TrocaTag("[DepositoBanco]", drContratoGraosCPR["DepositoBanco"].ToString());
            TrocaTag("[DepositoAgencia]", drContratoGraosCPR["DepositoAgencia"].ToString());
            TrocaTag("[DepositoConta]", drContratoGraosCPR["DepositoConta"].ToString());
            TrocaTag("[DepositoChavePix]", drContratoGraosCPR["DepositoChavePix"].ToString());

            // Company, client, custom-field and broker tags are replaced after the fixed tags. The
            // "_Corretora" suffix matches the dsClientes_Corretora table.
            TrocaTagsDadosEmpresa(dsContratoGraosCPR.Tables["dsEmpresa"]);
            TrocaTagsDadosClientes(dsContratoGraosCPR.Tables["dsClientes"]);
            TrocaTagsDadosCamposEspecificos(dsContratoGraosCPR.Tables["dsCamposEspecificos"]);
            TrocaTagsDadosClientes(dsContratoGraosCPR.Tables["dsClientes_Corretora"], "_Corretora");

            #endregion Dados dos Campos Adicionais

            #endregion Dados de Cabeçalho
        }

        /// <summary>
        /// Fills the principal's tags without a suffix and the authorized client's tags with
        /// "_Autorizado". The dates print as the raw ToString of the column, not through
        /// FormatHelper.Data.
        /// </summary>
        private void TrocaTagsDadosProcuracao(DataSet dsProcuracao)
        {
            #region Dados de Cabeçalho

            DataTable dtProcuracao = dsProcuracao.Tables["dsProcuracao"];

            if (dtProcuracao != null && dtProcuracao.Rows.Count > 0)
            {
                DataRow drProcuracao = dtProcuracao.Rows[0];

                TrocaTagsDadosClientes(dsProcuracao.Tables["dsClientes"]);
                TrocaTagsDadosClientes(dsProcuracao.Tables["dsClientes_Autorizado"], "_Autorizado");

                TrocaTag("[proc_dataValidade]", drProcuracao["DataValidade"].ToString());
                TrocaTag("[proc_dataEmissao]", drProcuracao["DataEmissao"].ToString());
            }

            #endregion Dados de Cabeçalho
        }

        private void TrocaTagsDadosPedido(DataSet dsPedidos)
        {
            #region Dados Pedido

            DataTable dtPedidos = dsPedidos.Tables["dsPedidos"];
            DataRow drPedidos = dtPedidos.Rows[0];
            // Order items are queried here rather than in RetornaDadosPedido, only to compute
            // totals and the total quantity.
            string sql = "Select it.Quantidade, ";
            sql += " it.ValorTotal, ";
            sql += " isnull(it.AliquotaICMS,0) as AliquotaICMS, ";
            sql += " isnull(it.ValorICMS,0) as ValorICMS, ";
            sql += " isnull(it.ValorICMSST,0) as ValorICMSST, ";
            sql += " isnull(it.ValorICMSFCPST,0) as ValorICMSFCPST, ";
            sql += " isnull(it.AliquotaIPI,0) as AliquotaIPI, ";
            sql += " isnull(it.ValorIPI,0) as ValorIPI ";
            sql += " From TAB_PedidosItens it";
            sql += " where it.codPedidos = " + drPedidos["CodPedido"].ToString();

            DataTable dtItens = _db.GerarTabela(sql, "tab");

            decimal vlrDescontos = ConversorHelper.Round(drPedidos["Descontos"].ToString(), 2);
            // The percentage discount is applied to the sum of item totals. For example, 1000 in
            // products at 10% gives 100.
            decimal vlrDescontosPercentual = ((ConversorHelper.Decimal(dtItens.Compute("Sum(ValorTotal)", "")) * ConversorHelper.Decimal(drPedidos["DescontoPercentual"].ToString())) / 100);
            decimal vlrAcrescimos = ConversorHelper.Round(drPedidos["Acrescimos"].ToString(), 2);
            decimal vlrFrete = ConversorHelper.Round(drPedidos["ValorFrete"].ToString(), 2);
            decimal vlrICMSST = ConversorHelper.Decimal(dtItens.Compute("Sum(ValorICMSST)", ""));
            decimal vlrFCPST = ConversorHelper.Decimal(dtItens.Compute("Sum(ValorICMSFCPST)", ""));
            decimal vlrIPI = ConversorHelper.Decimal(dtItens.Compute("Sum(ValorIPI)", ""));
            decimal vlrProdutos = ConversorHelper.Decimal(dtItens.Compute("Sum(ValorTotal)", ""));
            // Products plus surcharges, freight, ST, FCP ST and IPI, minus both discounts, rounded
            // to 2 places. For example, 1000 + 50 freight + 20 IPI − 30 discount − 100 percentage
            // discount = 940.
            decimal valorTotal = ConversorHelper.Round(vlrProdutos + vlrAcrescimos + vlrFrete + vlrICMSST + vlrFCPST + vlrIPI - vlrDescontos - vlrDescontosPercentual, 2);

            decimal quantidadeTotal = ConversorHelper.Decimal(dtItens.Compute("Sum(Quantidade)", ""));

            #endregion Dados Pedido

            #region Dados do Cliente

            TrocaTagsDadosClientes(dsPedidos.Tables["dsClientes"]);

            #endregion Dados do Cliente

            #region Dados da Empresa

            TrocaTagsDadosEmpresa(dsPedidos.Tables["dsEmpresa"]);

            #endregion Dados da Empresa

            TrocaTag("[ped_Numero]", drPedidos["Numero"].ToString());
            TrocaTag("[ped_NumeroOrigem]", drPedidos["NumeroOrigem"].ToString());
            TrocaTag("[ped_DataEmissao]", FormatHelper.Data(drPedidos["Data"].ToString()));
            TrocaTag("[ped_DataEmissaoExtenso]", DateHelper.ObterDataPorExtenso(ConversorHelper.Date(drPedidos["Data"].ToString())));

            if (ConversorHelper.Date(drPedidos["DataVencimento"].ToString()) != DateTime.MinValue)
            {
                TrocaTag("[ped_DataVencimento]", FormatHelper.Data(drPedidos["DataVencimento"].ToString()));
                TrocaTag("[ped_DataVencimentoExtenso]", DateHelper.ObterDataPorExtenso(ConversorHelper.Date(drPedidos["DataVencimento"].ToString())));
                TrocaTag("[ped_DiaVencimento]", drPedidos["DiaVencimento"].ToString());
                TrocaTag("[ped_MesVencimento]", drPedidos["MesVencimento"].ToString());
                TrocaTag("[ped_AnoVencimento]", drPedidos["AnoVencimento"].ToString());
            }
            else
            {
                TrocaTag("[ped_DataVencimento]", string.Empty);
                TrocaTag("[ped_DataVencimentoExtenso]", string.Empty);
                TrocaTag("[ped_DiaVencimento]", string.Empty);
                TrocaTag("[ped_MesVencimento]", string.Empty);
                TrocaTag("[ped_AnoVencimento]", string.Empty);
            }

            TrocaTag("[ped_Natureza]", drPedidos["NaturezaOperacao"].ToString());
            TrocaTag("[ped_Vendedor]", drPedidos["Vendedor"].ToString());
            TrocaTag("[ped_Observacoes]", drPedidos["Observacoes"].ToString());
            TrocaTag("[ped_ValorTotal]", valorTotal.ToString("N2"));
            TrocaTag("[ped_ValorTotalExtenso]", ConversorHelper.ValorExtenso(valorTotal, true).ToString());
            TrocaTag("[ped_QuantidadeTotal]", quantidadeTotal.ToString());
            // Page breaks become a CSS div here, because GerarPedido returns the HTML string
            // without going through GerarImpressao.
            TrocaTag("[Quebra_Pagina]", "<div style='page-break-before:always'>&nbsp;</div>");
        }

        /// <summary>
        /// Método para trocar as tags dos dados relacionados a nota.
        /// </summary>
        private void TrocaTagsDadosDocumentoAuxiliarNota(DataSet dsDocumentoAuxiliarNota)
        {
            #region Dados Nota

            // Builds two HTML tables: vlrFormasParametrosFichaResumo lists the note's items, and
            // vlrFormasParametros lists its payments. It then replaces the note, company, client,
            // guarantor and delivered-item tags. Nothing is replaced when the note row is missing.
            DataTable dtDocumentoAuxiliarNota = dsDocumentoAuxiliarNota.Tables["dsDocumentoAuxiliarNota"];
            if (dtDocumentoAuxiliarNota.Rows.Count > 0)
            {
                DataRow drDocumentoAuxiliarNota = dtDocumentoAuxiliarNota.Rows[0];

                #region Dados da Forma de Pagamento

                string vlrFormasParametros = string.Empty;
                string vlrFormasParametrosFichaResumo = string.Empty;
                vlrFormasParametrosFichaResumo += "<table border='1' cellpadding='6' cellspacing='1' style='width:100%' >";
                vlrFormasParametrosFichaResumo += "  <thead>";
                vlrFormasParametrosFichaResumo += "    <tr>";
                vlrFormasParametrosFichaResumo += "        <th  scope = 'col' colspan='2'> Produto</th>";
                vlrFormasParametrosFichaResumo += "        <th style='text-align: right' scope = 'col'>Quantidade</th>";
                vlrFormasParametrosFichaResumo += "        <th style='text-align: right' scope = 'col'>Valor Unitário</th>";
                vlrFormasParametrosFichaResumo += "        <th style='text-align: right' scope = 'col'>Valor Total</th>";
                vlrFormasParametrosFichaResumo += "    </tr>";
                vlrFormasParametrosFichaResumo += "  </thead>";
                vlrFormasParametrosFichaResumo += "  <tbody>";

                DataTable dtItens = dsDocumentoAuxiliarNota.Tables["dsItensNota"];
                foreach (DataRow drItens in dtItens.Rows)
                {
                    vlrFormasParametrosFichaResumo += "    <tr>";
                    vlrFormasParametrosFichaResumo += "        <td colspan='2'>" + drItens["ProdutoDescricao"].ToString() + "</td>";
                    vlrFormasParametrosFichaResumo += "        <td style='text-align: right;' > " + FormatHelper.Valor(drItens["QuantidadeLiquida"].ToString(), 2, 2) + "</td>";
                    vlrFormasParametrosFichaResumo += "        <td style='text-align: right'>" + FormatHelper.Valor(drItens["ValorUnitario"].ToString(), 2, 8) + "</td>";
                    vlrFormasParametrosFichaResumo += "        <td style='text-align: right'>" + FormatHelper.Valor(drItens["ValorTotal"].ToString(), 2, 2) + "</td>";
                    vlrFormasParametrosFichaResumo += "    </tr>";
                    // An item with notes gets an extra row spanning all five columns of the item
                    // table.
                    if (!string.IsNullOrEmpty(drItens["ObservacoesNF"].ToString()))
                    {
                        vlrFormasParametrosFichaResumo += "<tr>";
                        vlrFormasParametrosFichaResumo += "<td colspan='5'>" + drItens["ObservacoesNF"].ToString() + "</td>";
                        vlrFormasParametrosFichaResumo += "</tr>";
                    }
                }

                vlrFormasParametrosFichaResumo += "  </tbody>";
                vlrFormasParametrosFichaResumo += "</table>";

                vlrFormasParametros += "<table border='1' cellpadding='6' cellspacing='1' style='width:50%'>";
                vlrFormasParametros += "  <thead>";
                vlrFormasParametros += "    <tr>";
                vlrFormasParametros += "        <th colspan = '3' scope = 'col'>Forma de Pagamento</th>";
                vlrFormasParametros += "        <th style = 'text-align: center' scope = 'col'>Data</th>";
                vlrFormasParametros += "        <th style='text-align: right' scope = 'col'>Valor</th>";
                vlrFormasParametros += "    </tr>";
                vlrFormasParametros += "  </thead>";
                vlrFormasParametros += "  <tbody>";
                DataTable dtvlrFormasParametros = dsDocumentoAuxiliarNota.Tables["dsFormasPagamento"];
                foreach (DataRow drvlrFormasParametros in dtvlrFormasParametros.Rows)
                {
                    vlrFormasParametros += "<tr>";
                    vlrFormasParametros += "<td colspan='3'>" + drvlrFormasParametros["FormaPagamento"].ToString() + "</td>";
                    vlrFormasParametros += "<td style = 'text-align: center' >" + FormatHelper.Data(drvlrFormasParametros["Data"].ToString()) + "</td>";
                    vlrFormasParametros += "<td style='text-align: right'>" + FormatHelper.Valor(drvlrFormasParametros["Valor"].ToString(), 2, 2) + "</td>";
                    vlrFormasParametros += "</tr>";
                }

                vlrFormasParametros += "</tbody>";

                vlrFormasParametros += "</table>";

                #endregion Dados da Forma de Pagamento

                TrocaTag("[nota_Numero]", drDocumentoAuxiliarNota["NumeroNota"].ToString());
                TrocaTag("[nota_DataEmissao]", FormatHelper.Data(drDocumentoAuxiliarNota["DataEmissao"].ToString()));
                TrocaTag("[nota_DataEmissaoExtenso]", drDocumentoAuxiliarNota["DataEmissaoExtenso"].ToString());
                TrocaTag("[nota_Natureza]", drDocumentoAuxiliarNota["NaturezaOperacao"].ToString());
                TrocaTag("[nota_MensagemAdicional]", drDocumentoAuxiliarNota["MensagemAdicional"].ToString());
                TrocaTag("[nota_ValorTotal]", FormatHelper.Valor(drDocumentoAuxiliarNota["ValorContabil"].ToString(), 2, 2));
                TrocaTag("[nota_ValorTotalExtenso]", ConversorHelper.ValorExtenso(ConversorHelper.Decimal(drDocumentoAuxiliarNota["ValorContabil"].ToString()), true));
                TrocaTag("[nota_NumeroParcelas]", drDocumentoAuxiliarNota["NumeroParcelas"].ToString());
                // These two values print as the ToString of the decimal columns filled in
                // RetornaDadosDocumentoAuxiliarNota.
                TrocaTag("[nota_ValorEntrada]", drDocumentoAuxiliarNota["ValorEntrada"].ToString());
                TrocaTag("[nota_ValorPrazoBoletos]", drDocumentoAuxiliarNota["ValorPrazoBoletos"].ToString());
                TrocaTag("[nota_ValorPrestacaoPrazoBoletos]", FormatHelper.Valor(drDocumentoAuxiliarNota["ValorPrestacao"].ToString(), 2, 2));
                // MinValue, set when there are no installments, prints as blank for both due
                // dates.
                if (ConversorHelper.Date(drDocumentoAuxiliarNota["VencimentoPrimeiraPrestacao"].ToString()) != DateTime.MinValue)
                {
                    TrocaTag("[nota_VencimentoPrimeiraPrestacaoPrazoBoletos]", ConversorHelper.String(ConversorHelper.Date(drDocumentoAuxiliarNota["VencimentoPrimeiraPrestacao"].ToString())));
                }
                else
                {
                    TrocaTag("[nota_VencimentoPrimeiraPrestacaoPrazoBoletos]", string.Empty);
                }
                if (ConversorHelper.Date(drDocumentoAuxiliarNota["VencimentoUltimaPrestacao"].ToString()) != DateTime.MinValue)
                {
                    TrocaTag("[nota_VencimentoUltimaPrestacaoPrazoBoletos]", ConversorHelper.String(ConversorHelper.Date(drDocumentoAuxiliarNota["VencimentoUltimaPrestacao"].ToString())));
                }
                else
                {
                    TrocaTag("[nota_VencimentoUltimaPrestacaoPrazoBoletos]", string.Empty);
                }

                TrocaTag("[nota_FormasPagamento]", vlrFormasParametros);
                TrocaTag("[nota_Produtos]", vlrFormasParametrosFichaResumo);
                // The page-break tag is replaced with the Word-style div before output, whatever
                // the mode.
                TrocaTag("[Quebra_Pagina]", "<div style='page-break-before:always'>&nbsp;</div>");

                #region Dados da Empresa

                TrocaTagsDadosEmpresa(dsDocumentoAuxiliarNota.Tables["dsEmpresa"]);

                #endregion Dados da Empresa

                #region Dados do Cliente

                TrocaTagsDadosClientes(dsDocumentoAuxiliarNota.Tables["dsClientes"]);

                #endregion Dados do Cliente

                #region Dados do Avalista

                TrocaTagsDadosClientes(dsDocumentoAuxiliarNota.Tables["dsClientes_Avalista"], "_Avalista");

                #endregion Dados do Avalista

                // contrato is left false, so the delivered items use the three-column layout with
                // totals.
                TrocaTagsDadosItensAtendidos(dsDocumentoAuxiliarNota.Tables["dsItensAtendidos"]);
            }

            #endregion Dados Nota
        }

        /// <summary>
        /// Registers each table under its TableName, which must match the dataset names in the
        /// report file. The logo company is the session company, or 1 when that is not positive,
        /// and a positive codEmpresasLogo overrides both.
        /// </summary>
        private ReportViewer GerarRelatorio(DataSet dsDados, string caminhoRDLC, int codEmpresasLogo = 0)
        {
            ReportViewer report = new ReportViewer();

            foreach (DataTable dt in dsDados.Tables)
            {
                report.ReportDataSource.Add(new Impressao.ReportDataSource(dt.TableName, dt));
            }

            report.CodEmpresaLogo = ConversorHelper.Int(_db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(_db.SessionUser.CodEmpresa) : 1;
            if (codEmpresasLogo > 0) report.CodEmpresaLogo = codEmpresasLogo;
            report.OrientacaoImpressao = OrientacaoImpressao.Retrato;

            report.ReportPath = caminhoRDLC;
            return report;
        }

        #endregion Métodos Privados

        #region Métodos Chamados pelo Formulario

        /// <summary>
        /// HTML templates are filled and rendered to the page. Report templates instead get the
        /// contract data passed with the DataSet read from the report file through DatasetHelper
        /// and are rendered through the viewer.
        /// </summary>
        public void GerarContrato(int codContratos)
        {
            DataSet dsDados = RetornaDadosContrato(codContratos);

            if (_formatoimpresao == FormatoImpressao.HTML)
            {
                TrocaTagsDadosContrato(dsDados);
                GerarImpressao();
            }
            else
            {
                // The result of CarregarDadosRelatorio replaces dsDados, so only what it returns
                // is given to the report.
                DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                dsDados = DatasetHelper.CarregarDadosRelatorio(dsDados, dsTabelas);
                GerarRelatorio(dsDados, _caminhoArquivo).Gerar(_upp);
            }
        }

        /// <summary>
        /// Método Responsável por Gerar Contrato de Grãos CPR!
        /// </summary>
        public void GerarContratoGraosCPR(int CodContratosGraosCPR, int CodContratosGraosCPRBaixas = 0)
        {
            // Same two paths as GerarContrato. The report path first turns the custom-field rows
            // into one row of named columns through CarregarCamposEspecificos.
            DataSet dsDados = RetornaDadosContratoGraosCPR(CodContratosGraosCPR, CodContratosGraosCPRBaixas);

            if (_formatoimpresao == FormatoImpressao.HTML)
            {
                TrocaTagsDadosContratoGraosCPR(dsDados);
                GerarImpressao();
            }
            else
            {
                dsDados = CarregarCamposEspecificos(dsDados);

                DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                dsDados = DatasetHelper.CarregarDadosRelatorio(dsDados, dsTabelas);
                GerarRelatorio(dsDados, _caminhoArquivo).Gerar(_upp);
            }
        }

        /// <summary>
        /// Método responsável por Gerar Contrato Grãos CPR em Bytes!
        /// </summary>
        public byte[] GerarContratosGraosCPRBytes(int CodContratosGraosCPR, int CodContratosGraosCPRBaixas = 0)
        {
            // Byte-returning version of GerarContratoGraosCPR. In HTML mode GerarBytes is used, so
            // the lowercase page-break tag applies.
            DataSet dsDados = RetornaDadosContratoGraosCPR(CodContratosGraosCPR, CodContratosGraosCPRBaixas);

            if (dsDados != null)
            {
                if (_formatoimpresao == FormatoImpressao.HTML)
                {
                    TrocaTagsDadosContratoGraosCPR(dsDados);
                    return GerarBytes();
                }
                else
                {
                    dsDados = CarregarCamposEspecificos(dsDados);
                    DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                    dsDados = DatasetHelper.CarregarDadosRelatorio(dsDados, dsTabelas);
                    return GerarRelatorio(dsDados, _caminhoArquivo).GerarBytes();
                }
            }
            return null;
        }

        public void GerarProcuracao(int codContratosProcuracao)
        {
            DataSet dsDados = RetornaDadosProcuracao(codContratosProcuracao);

            if (_formatoimpresao == FormatoImpressao.HTML)
            {
                TrocaTagsDadosProcuracao(dsDados);
                GerarImpressao();
            }
            else
            {
                DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                dsDados = DatasetHelper.CarregarDadosRelatorio(dsDados, dsTabelas);
                GerarRelatorio(dsDados, _caminhoArquivo).Gerar(_upp);
            }
        }

        /// <summary>
        /// Método para geração de um pedido.
        /// </summary>
        public string GerarPedido(int codPedido)
        {
            // No format check: the order template is always filled as text and returned as an HTML
            // string, not rendered.
            DataSet dsDados = RetornaDadosPedido(codPedido);
            TrocaTagsDadosPedido(dsDados);
            return _modeloContrato;
        }

        /// <summary>
        /// Método Responsável por Gerar Documento Auxiliar de Nota Fiscal em Bytes!
        /// </summary>
        public byte[] EmiteDocumentoAuxiliarNotaBytes(int codNotas)
        {
            // Byte-returning note document. In report mode the note's company is passed as the
            // logo company when the note row exists.
            DataSet dataSet = RetornaDadosDocumentoAuxiliarNota(codNotas);

            if (dataSet != null)
            {
                if (_formatoimpresao == FormatoImpressao.HTML)
                {
                    TrocaTagsDadosDocumentoAuxiliarNota(dataSet);
                    return GerarBytes();
                }
                else
                {
                    DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                    dataSet = DatasetHelper.CarregarDadosRelatorio(dataSet, dsTabelas);

                    int codEmpresas = 0;
                    DataTable dt = dataSet.Tables["dsDocumentoAuxiliarNota"];
                    if (dt.Rows.Count > 0)
                        codEmpresas = ConversorHelper.Int(dt.Rows[0].Field<int>("CodEmpresas"));
                    return GerarRelatorio(dataSet, _caminhoArquivo, codEmpresas).GerarBytes();
                }
            }
            return null;
        }

        /// <summary>
        /// Same as EmiteDocumentoAuxiliarNotaBytes, but the result is rendered to the page through
        /// GerarImpressao or the viewer.
        /// </summary>
        public void EmiteDocumentoAuxiliarNotaPDF(int codNotas)
        {
            DataSet dataSet = RetornaDadosDocumentoAuxiliarNota(codNotas);

            if (dataSet != null)
            {
                if (_formatoimpresao == FormatoImpressao.HTML)
                {
                    TrocaTagsDadosDocumentoAuxiliarNota(dataSet);
                    GerarImpressao();
                }
                else
                {
                    DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
                    dataSet = DatasetHelper.CarregarDadosRelatorio(dataSet, dsTabelas);

                    int codEmpresas = 0;
                    DataTable dt = dataSet.Tables["dsDocumentoAuxiliarNota"];
                    if (dt.Rows.Count > 0)
                        codEmpresas = ConversorHelper.Int(dt.Rows[0].Field<int>("CodEmpresas"));
                    GerarRelatorio(dataSet, _caminhoArquivo, codEmpresas).Gerar(_upp);
                }
            }
        }
        #endregion Métodos Chamados pelo Formulario

        #region Métodos de Campos Específicos e Preview

        /// <summary>
        /// Método para gerar o modelo de contrato de grãos substituindo os dados da as tag dos campos específicos.
        /// </summary>
        public DataSet CarregarCamposEspecificos(DataSet dsDadosCamposEspecificos)
        {

            // Turns the rows of dsCamposEspecificos into a one-row table with the same name, with
            // one string column per field description. For example, rows (Lote, "7") and (Armazem,
            // list code) give columns Lote="7" and Armazem=<list description>.
            DataTable dtCamposEspecificos = dsDadosCamposEspecificos.Tables["dsCamposEspecificos"];
            #region Campos Específicos

            // The old table is removed before the new one with the same name is added, since a
            // DataSet cannot hold two tables with one name.
            dsDadosCamposEspecificos.Tables.Remove("dsCamposEspecificos");

            string camposEspecificos = string.Empty;
            string campoEspecifico = string.Empty;

            DataTable dtcamposEspecificos = new DataTable("dsCamposEspecificos");

            foreach (DataRow dr in dtCamposEspecificos.Rows)
            {
                camposEspecificos = dr.Field<string>("DescricaoCampo");
                DataColumn dc1 = new DataColumn(camposEspecificos, typeof(string));
                // Columns refuse DBNull, so each column must be given a value before Rows.Add.
                // Every field with a non-empty name is set in the second loop. Two rows with the
                // same name make Columns.Add throw DuplicateNameException.
                dc1.AllowDBNull = false;

                if (!string.IsNullOrEmpty(camposEspecificos))
                    dtcamposEspecificos.Columns.Add(dc1);
            }

            DataRow newRow = dtcamposEspecificos.NewRow();

            foreach (DataRow dr in dtCamposEspecificos.Rows)
            {
                campoEspecifico = ConversorHelper.String(dr.Field<string>("Valor"));
                // List-type fields (TipoCampo 3) store a Cod, and its description from
                // TAB_CamposEspecificosLista is written into the column.
                if (ConversorHelper.Int(dr["TipoCampo"]) == 3)
                {
                    string campoEspecificoValor = _db.PegaCampo("TAB_CamposEspecificosLista", "Descricao", "", "Where Cod = " + ConversorHelper.Int(dr["Valor"]).ToString(), "Cod", "");
                    newRow.SetField(dr.Field<string>("DescricaoCampo"), ConversorHelper.String(campoEspecificoValor));
                }
                else
                {
                    if (dtcamposEspecificos.Columns.Contains(dr.Field<string>("DescricaoCampo")))
                        newRow.SetField(dr.Field<string>("DescricaoCampo"), ConversorHelper.String(campoEspecifico));
                }
            }



            // The single row is added only after all fields are set, so the report reads each
            // custom field as a column of row 0.
            dtcamposEspecificos.Rows.Add(newRow);
            dsDadosCamposEspecificos.Tables.Add(dtcamposEspecificos);

            #endregion Campos Específicos

            return dsDadosCamposEspecificos;
        }

        /// <summary>
        /// Método para gerar o documento de preview onde os campos estão em branco
        /// </summary>
        public void GerarPreview()
        {
            // Reads the report's datasets twice. One copy has its columns cleared and a single
            // empty row added per table, so after going through DatasetHelper the report renders
            // with every field blank.
            DataSet dsDados = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
            DataSet dsTabelas = DatasetHelper.CarregarDataSetRelatorio(_caminhoArquivo);
            foreach (DataTable dt in dsDados.Tables)
            {
                dt.Columns.Clear();

                DataRow _newRow = dt.NewRow();
                dt.Rows.Add(_newRow);
            }

            dsDados = DatasetHelper.CarregarDadosRelatorio(dsDados, dsTabelas);

            GerarRelatorio(dsDados, _caminhoArquivo).Gerar(_upp);
        }

        #endregion Métodos de Campos Específicos e Preview

    }
}
