/*
 * Builds a user-defined report from a stored version: it checks the version, loads the layout
 * file, rewrites each SQL query by replacing $ and # markers with permission conditions, filter
 * text or SQL parameters, runs the queries into DataTables, and turns them into a ReportViewer or
 * CSV bytes. Values come either from the screen's ListView (Gerar, GerarBytes with
 * MV_RelatorioPersonalizado) or from an automatic routine's stored values. Loading fills instance
 * fields that the build step reads afterwards. Only the per-query SQL parameter list is ever
 * cleared, so a second call on the same instance adds to the first call's data.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios
{
    public class GeradorRelatorios
    {
        /// <summary>
        /// All queries, permissions, the session user and the active user go through this context.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Handed to GerarReport and ReportViewer.Gerar when the report is sent to the screen; it
        /// may be null.
        /// </summary>
        private System.Web.UI.UpdatePanel _upp;
        /// <summary>
        /// The RDLC layout bytes of the chosen report file; it stays null in TXT mode, where no
        /// layout is loaded.
        /// </summary>
        private byte[] _arquivoRelatorio;
        /// <summary>
        /// Page width read from a PageWidth column in the first row of any query result; if several
        /// queries have that column, the last one wins. Zero leaves the layout's own width.
        /// </summary>
        private decimal _widthRelatorioPersonalizado = 0;

        /// <summary>
        /// $ markers whose condition comes from the active user's permissions rather than from a
        /// stored filter. Each entry ends in "(", because markers are matched together with their
        /// opening parenthesis.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<string> _palavrasReservadas { get; } = new System.Collections.ObjectModel.ReadOnlyCollection<string>(new string[] {
                "$FiltroTabelaPreco(",
                "$FiltroNatureza(",
                "$FiltroEmpresa(",
                "$FiltroVendedor(",
                "$FiltroBancos(",
                "$FiltroUsuarioAtivo(",
                });

        /// <summary>
        /// Report parameter name mapped to its value text, passed to the ReportViewer; a repeated
        /// name makes Dictionary.Add throw.
        /// </summary>
        Dictionary<string, string> _parametrosRelatorio = new Dictionary<string, string>();

        /// <summary>
        /// One entry per query that returned a table, plus the MV_Filtros table when filters are
        /// printed.
        /// </summary>
        List<MV_RelatorioDataSources> _dataSources = new List<MV_RelatorioDataSources>();

        /// <summary>
        /// Caption and value pairs for the filters applied, printed in the report when
        /// ImprimirFiltrosRelatorio is set.
        /// </summary>
        List<MV_Filtros> _filtros = new List<MV_Filtros>();

        List<System.Data.SqlClient.SqlParameter> _parametrosSQL = new List<System.Data.SqlClient.SqlParameter>();

        public GeradorRelatorios(DataBaseEntities db = null, System.Web.UI.UpdatePanel upp = null)
        {
            // A shared context keeps the caller's session user and permissions; otherwise a new
            // context is created.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
        }


        /// <summary>
        /// Envia pela SESSION[ REPORT ] um relatorio (Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer) já formatado.
        /// Para exibir basta ir em "Reports/Viewer.aspx" e capturar session[REPORT] do viewer.
        /// </summary>
        /// <param name="relatorioPersonalizado">MV_RelatorioPersonalizado</param>
        public void Gerar(MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            // Business exceptions pass through unchanged, while any other exception is turned into
            // a business message by GerarExcecao.
            try
            {
                if(relatorioPersonalizado.ModoImpressao == ModoImpressao.TXT)
                {
                    // In TXT mode each data source becomes its own CSV, and each one is sent to
                    // GerarReport as a separate TXT output.
                    byte[][] csv = GerarRelatorioCSV(relatorioPersonalizado);
                    foreach(byte[] bytes in csv)
                        new GerarReport(_upp).Gerar(System.Text.Encoding.UTF8.GetString(bytes), GerarReport.Format.TXT, "", false);
                }
                else
                {
                    ReportViewer relatorio = GerarRelatorio(relatorioPersonalizado);
                    relatorio.Gerar(_upp);
                }
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
            catch (Exception ex)
            {
                // If the exception message is blank, GerarExcecao throws nothing and the call ends
                // without output.
                GerarExcecao(ex);
            }
           
        }

        /// <summary>
        /// Com o relatorio gerado, e possivel recuperar os bytes dele usando GerarBytes().
        /// Utilizando este metodo a session[REPORT] nao é utilizada e nao e possivel utilizar o Viewer.aspx.
        /// </summary>
        /// <param name="relatorioPersonalizado">MV_RelatorioPersonalizado</param>
        /// <returns>Bytes do relatorio (Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer) GerarBytes()</returns>
        public byte[] GerarBytes(MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            // Same flow as Gerar, but the bytes are returned instead of being sent to the screen.
            try
            {
                if(relatorioPersonalizado.ModoImpressao == ModoImpressao.TXT)
                {
                    byte[][] csv = GerarRelatorioCSV(relatorioPersonalizado);
                    // Only the first CSV is returned, because the loop returns on its first pass.
                    // RetornaCSV throws when there is no data, so a first CSV always exists here.
                    foreach(byte[] bytes in csv)
                        return bytes;
                }
                else
                {
                    ReportViewer relatorio = GerarRelatorio(relatorioPersonalizado);
                    return relatorio.GerarBytes();
                }
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
            catch (Exception ex)
            {
                GerarExcecao(ex);
            }
            // Reached only when GerarExcecao returned without throwing, which happens when the
            // message is blank.
            return null;
        }

        /// <summary>
        /// Tratamento das excecoes relacioandas ao relatorio.
        /// </summary>
        /// <param name="ex">Excecao do método a ser avaliada e tratada.</param>
        public void GerarExcecao(Exception ex)
        {
            // The innermost useful text is usually in the inner exception, so its message is
            // preferred when one exists.
            string mensagem = (ex.InnerException ?? ex).Message.Trim();

            if (!string.IsNullOrWhiteSpace(mensagem))
            {
                // This matches the message raised when the code sets a parameter that the RDLC
                // does not declare. The name is the text between the first pair of single quotes;
                // for example, "...parameter 'DataIni' that is not defined..." gives DataIni.
                if (mensagem.Contains("An attempt was made to set a report parameter") && mensagem.Contains("that is not defined in this report"))
                {
                    throw new RegraDeNegocioException(string.Format("Parâmetro [{0}] não definido no arquivo do relatório.", mensagem.Split('\'')[1]));
                }
                else
                {
                    string excecao = string.Format("Definição do arquivo do relatório é inválido.{0}{1}", Environment.NewLine, mensagem);

                    // A second-level inner message is appended as well, because it often carries
                    // the layout detail.
                    if (ex.InnerException?.InnerException != null)
                        excecao += Environment.NewLine + ex.InnerException.InnerException.Message;

                    throw new RegraDeNegocioException(excecao);
                }
            }
        }


        /// <summary>
        /// The screen path sends true to RetornaReport, so the logo company is set from the session
        /// user.
        /// </summary>
        private ReportViewer GerarRelatorio(MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            CarregarDados(relatorioPersonalizado);
            return RetornaReport(true, relatorioPersonalizado);
        }

        private byte[][] GerarRelatorioCSV(MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            CarregarDados(relatorioPersonalizado);
            return RetornaCSV();
        }


        /// <summary>
        /// The order matters here: the version must be found and validated before the layout is
        /// loaded, and the filters are read last because they need the version's code.
        /// </summary>
        private void CarregarDados(MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            TAB_GeradorRelatorios geradorRelatorios = new Configuracoes.PesquisarConfiguracoes(_db).Pesquisar(relatorioPersonalizado.CodGeradorRelatorios);

            // The version is found through the chosen file's CodGeradorRelatoriosVersoes. An
            // unknown file code gives null, and RealizaValidacoes then rejects it.
            var geradorRelatoriosVersoes = _db.TAB_GeradorRelatoriosVersoes.Where(x => x.Cod == _db.TAB_GeradorRelatoriosArquivos.Where(y => y.Cod == relatorioPersonalizado.CodArquivoGeradorRelatorios).Select(y => y.CodGeradorRelatoriosVersoes).FirstOrDefault()).FirstOrDefault();

            RealizaValidacoes(geradorRelatorios, geradorRelatoriosVersoes, relatorioPersonalizado.ModoImpressao);

            // The layout is only needed to render the report; TXT output is built from the data
            // tables alone.
            if (relatorioPersonalizado.ModoImpressao != ModoImpressao.TXT)
            {
                TAB_GeradorRelatoriosArquivos tab_arquivoGeradorRelatorio = new PesquisarArquivos(_db).Pesquisar(relatorioPersonalizado.CodArquivoGeradorRelatorios);
                _arquivoRelatorio = tab_arquivoGeradorRelatorio.ArquivoBytes;
            }

            if (_arquivoRelatorio == null && relatorioPersonalizado.ModoImpressao != ModoImpressao.TXT)
                throw new RegraDeNegocioException("Arquivo do relatório não encontrado para gerar o relatório.");
            
            // This fills _parametrosRelatorio, _dataSources and _filtros, which are later read by
            // RetornaReport or RetornaCSV.
            RecuperaFiltrosParametros(relatorioPersonalizado, geradorRelatoriosVersoes);
        }

        /// <summary>
        /// Reads the report parameters of the given versions on the server; a version code that is
        /// null counts as 0. The rows are then joined in memory with the screen values by filter
        /// code. This is an inner join, so a parameter with no screen value is dropped.
        /// </summary>
        private List<MV_ValoresComponentes> RecuperaParametrosRelatorio(List<int> codGeradorRelatoriosVersoes, List<MV_FiltrosParametrosPersonalizados> valoresListView)
        {
            return _db.TAB_FiltrosParametrosPersonalizados.Where(x => (int?)x.TipoParametro == (int)TipoParametroFiltrosParametros.ParametroRelatorio && x.TipoRegistro == TipoRegistroFiltrosParametros.Parametro &&
                (int?)x.TipoParametro == (int)TipoParametroFiltrosParametros.ParametroRelatorio &&
                codGeradorRelatoriosVersoes.Contains(x.CodGeradorRelatoriosVersoes ?? 0)).AsEnumerable().Join(valoresListView, fp => fp.Cod, vlv => vlv.CodFiltrosParametrosPersonalizados, (fp, vlv) => new MV_ValoresComponentes
                {
                    Nome = fp.Nome,
                    Componente = fp.Componente,
                    Descricao = fp.Descricao,
                    MultiplaEscolha = fp.PermiteMultiplaSelecaoItens,
                    Opcional = fp.Opcional,
                    Operacao = fp.Operacao,
                    TipoCampo = fp.TipoCampo,
                    Valor = vlv.Valor,
                    ValorDescricao = vlv.ValorDescricao,
                    RotinasAutomaticas = false,
                    SolicitarParametroEmTela = fp.SolicitarParametroEmTela,
                    ConsultaSQLParametro = fp.ConsultaSQLParametro
                }).ToList();
        }


        private void RecuperaFiltrosParametros(MV_RelatorioPersonalizado relatorioPersonalizado, TAB_GeradorRelatoriosVersoes geradorRelatoriosVersoes)
        {
            List<MV_ValoresComponentes> filtrosParametrosPersonalizados, parametrosRelatorio;

            /*Converte filtros da tela em listView para entidade MV_FiltrosParametrosPersonalizados.*/
            List<MV_FiltrosParametrosPersonalizados> listFiltrosParametrosPersonalizados = new List<MV_FiltrosParametrosPersonalizados>();

            // Without a ListView the value list stays empty, so both joins below yield nothing and
            // neither parameters nor custom filters are applied.
            if (relatorioPersonalizado.ListView != null)
            {
                foreach (System.Web.UI.WebControls.ListViewDataItem item in relatorioPersonalizado.ListView.Items)
                {
                    // Each row of the screen's list is turned into a filter code with its value,
                    // its description and any auxiliary value.
                    listFiltrosParametrosPersonalizados.Add(new FiltrosParametrosPersonalizados(_db).RetornaCamposListView(relatorioPersonalizado.ListView,
                        item, relatorioPersonalizado.ProdutosCRM, relatorioPersonalizado.CentrosCustoGridItens, false, false));
                }
            }

            parametrosRelatorio = RecuperaParametrosRelatorio(new List<int>() {
                geradorRelatoriosVersoes.Cod
            }, listFiltrosParametrosPersonalizados);

            // Filters, and parameters of type ParametroConsultaSQL, of this version with their
            // screen values. These feed the $ and # markers in the queries, not the report
            // parameters.
            filtrosParametrosPersonalizados = _db.TAB_FiltrosParametrosPersonalizados.Where(x => x.CodGeradorRelatoriosVersoes == geradorRelatoriosVersoes.Cod &&
                (x.TipoRegistro == TipoRegistroFiltrosParametros.Filtro || (int?)x.TipoParametro == (int)TipoParametroFiltrosParametros.ParametroConsultaSQL)).AsEnumerable().Join(listFiltrosParametrosPersonalizados, fp => fp.Cod, vlv => vlv.CodFiltrosParametrosPersonalizados, (fp, vlv) => new MV_ValoresComponentes
                {
                    Nome = fp.Nome,
                    Componente = fp.Componente,
                    Descricao = fp.Descricao,
                    MultiplaEscolha = fp.PermiteMultiplaSelecaoItens,
                    Opcional = fp.Opcional,
                    Operacao = fp.Operacao,
                    TipoCampo = fp.TipoCampo,
                    Valor = vlv.Valor,
                    ValorDescricao = vlv.ValorDescricao,
                    ValorCampoAuxiliar = vlv.ValorCampoAuxiliar,
                    ValorDescricaoCampoAuxiliar = vlv.ValorDescricaoCampoAuxiliar,
                    CarregarInscricoesCliente = fp.CarregarInscricoesCliente,
                    CarregarGrupoEconomicoCliente = fp.CarregarGrupoEconomicoCliente,
                    RotinasAutomaticas = false,
                }).ToList();

            // SQL definitions linked to the chosen file. When the list is empty, every definition
            // of the version is used.
            List<int> arquivosSQLs = _db.TAB_GeradorRelatoriosArquivosSQLs.Where(gras => gras.CodGeradorRelatoriosArquivos == relatorioPersonalizado.CodArquivoGeradorRelatorios).Select(gras => gras.CodGeradorRelatoriosSQLs).ToList();

            // The version's own definitions collection, which CarregaDataSourcesEParametros
            // narrows to the linked codes.
            var queryDefinicoesSQLs = geradorRelatoriosVersoes.TAB_GeradorRelatoriosSQLs.AsQueryable();

            //Realiza a chamada da carga de datasources (para utilizar no relatório) e parametros (para baixar o arquivo customizado)
            CarregaDataSourcesEParametros(parametrosRelatorio, filtrosParametrosPersonalizados, arquivosSQLs, queryDefinicoesSQLs, relatorioPersonalizado.CodGeradorRelatorios, relatorioPersonalizado);
        }


        /// <summary>
        /// Turns a reserved $ marker into a SQL condition on filtroAlias, the text inside the
        /// marker's parentheses. For example, $FiltroEmpresa(p.CodEmpresa) with permitted companies
        /// 1 and 3 gives "p.CodEmpresa in (1,3) ". It also records a caption for printing when
        /// there is one.
        /// </summary>
        private string RetornaFiltroPorPalavraReservada(string filtroAlias, string palavraReservada)
        {
            string retorno = string.Empty;

            string nome = string.Empty;
            string valor = string.Empty;

            Permissao permissao = new Permissao(_db);

            switch (palavraReservada)
            {
                case "$FiltroTabelaPreco(":
                    nome = "Tabela(s) de Preço: ";
                    valor = string.Join(",", permissao.QueryTabelaPrecoDescricao().ToArray());
                    retorno = filtroAlias + " in (" + string.Join(",", permissao.QueryTabelaPreco().ToArray()) + ") ";
                    break;

                case "$FiltroNatureza(":
                    var queryNaturezaOperacaoBloqueadas = permissao.QueryNaturezaOperacaoBloqueadas(false).ToArray();
                    // With no blocked natures the marker becomes an always-true condition and no
                    // caption is recorded.
                    if (queryNaturezaOperacaoBloqueadas.Count() > 0)
                    {
                        nome = "Natureza(s) de Operação: ";
                        valor = string.Join(",", permissao.QueryNaturezaOperacaoBloqueadasDescricao(false).ToArray());
                        retorno = filtroAlias + " not in (" + string.Join(",", queryNaturezaOperacaoBloqueadas) + ") ";
                    }
                    else
                        retorno = "1 = 1 ";
                    break;

                case "$FiltroEmpresa(":
                    nome = "Empresa(s): ";
                    valor = string.Join(",", permissao.QueryEmpresasDescricao().ToArray());
                    retorno = filtroAlias + " in (" + string.Join(",", permissao.QueryEmpresas().ToArray()) + ") ";
                    break;

                case "$FiltroVendedor(":
                    // The vendor condition depends on the active user's setting: permitted vendors
                    // give an in list, all vendors give no restriction, and blocked vendors give a
                    // not in list.
                    switch (_db.UsuarioPermissoes.PermiteVisualizarRegistrosFuncionarios)
                    {
                        case PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados:
                            MV_PermissaoUsuarioFuncionarios funcionariosHabilitados = permissao.PermissaoFuncionarios(false);

                            nome = "Vendedor(es): ";
                            valor = string.Join(",", funcionariosHabilitados.DescricaoFuncionarios);
                            retorno = filtroAlias + " in (" + string.Join(",", funcionariosHabilitados.CodFuncionarios) + ") ";
                            break;

                        case PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios:
                            retorno = "1 = 1 ";
                            break;

                        // A blocked list records no caption, because nome stays empty.
                        case PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios:
                            MV_PermissaoUsuarioFuncionarios funcionariosBloqueados = permissao.PermissaoFuncionarios(false);
                            retorno = filtroAlias + " not in (" + string.Join(",", funcionariosBloqueados.CodFuncionarios) + ") ";
                            break;

                        // Any other setting, or an unknown marker, leaves retorno empty, so the
                        // marker is replaced with nothing.
                        default:
                            break;
                    }
                    break;


                case "$FiltroBancos(":
                    nome = "Banco(s): ";
                    valor = string.Join(",", permissao.QueryBancoMovimentacaoDescricao().ToArray());
                    retorno = filtroAlias + " in (" + string.Join(",", permissao.QueryBancoMovimentacao().ToArray()) + ") ";
                    break;

                case "$FiltroUsuarioAtivo(":
                    nome = "Usuário Ativo: ";
                    valor = _db.UsuarioAtivo.Cod.ToString();
                    retorno = filtroAlias + " = " + _db.UsuarioAtivo.Cod.ToString();
                    break;

                default:

                    break;
            }

            // A caption is stored only when both the label and the value are present; the
            // always-true cases therefore print nothing.
            if (!string.IsNullOrWhiteSpace(nome) && !string.IsNullOrWhiteSpace(valor))
                _filtros.Add(new MV_Filtros() { Campo = nome, Valor = valor });

            return retorno;
        }


        /// <summary>
        /// The checks run in this order and the first failure wins: the version must exist; outside
        /// TXT it needs a file; it always needs at least one SQL definition; and reports of the
        /// NovaTelaMenu purpose need at least one filter or parameter.
        /// </summary>
        private void RealizaValidacoes(TAB_GeradorRelatorios geradorRelatorios, TAB_GeradorRelatoriosVersoes geradorRelatoriosVersoes, ModoImpressao modoImpressao)
        {
            if (geradorRelatoriosVersoes == null)
                throw new RegraDeNegocioException("Versão do gerador de relatórios não encontrada.");
            else if (geradorRelatoriosVersoes.TAB_GeradorRelatoriosArquivos.Count == 0 && modoImpressao != ModoImpressao.TXT)
                throw new RegraDeNegocioException("Nenhum arquivo de relatório vinculado ao gerador de relatórios.");
            else if (geradorRelatoriosVersoes.TAB_GeradorRelatoriosSQLs.Count == 0)
                throw new RegraDeNegocioException("Nenhuma definição SQL cadastrada para este gerador de relatórios.");
            else if (geradorRelatorios.Finalidade == GeradorRelatoriosFinalidade.NovaTelaMenu && !geradorRelatoriosVersoes.TAB_FiltrosParametrosPersonalizados.Any())
                throw new RegraDeNegocioException("Nenhum filtro cadastrado para este gerador de relatórios.");

        }


        private void CarregaDataSourcesEParametros(List<MV_ValoresComponentes> parametrosRelatorio, List<MV_ValoresComponentes> filtrosRelatorios, List<int> arquivosSQLs, IQueryable<TAB_GeradorRelatoriosSQLs> queryDefinicoesSQLs, int codGeradorRelatorios, MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            /*Carrega parametros do relatorio*/
            foreach (MV_ValoresComponentes parametro in parametrosRelatorio)
            {
                // The value is computed without SQL mode, so it is display text, not a SQL
                // fragment.
                _parametrosRelatorio.Add(parametro.Nome, RetornaValorParametroRelatorio(parametro));
            }

            /*Carrega queries definidas no relatorio para gerar o dataSources*/
            List<TAB_GeradorRelatoriosSQLs> tab_definicoesSQLs;
            if (arquivosSQLs.Any())
            {
                // PredicateBuilder.True followed by And leaves only the Contains test.
                // AsExpandable lets LinqKit apply the built expression to the query.
                System.Linq.Expressions.Expression<Func<TAB_GeradorRelatoriosSQLs, bool>> filtroDefinicaoSQLArqui = PredicateBuilder.True<TAB_GeradorRelatoriosSQLs>();
                filtroDefinicaoSQLArqui = filtroDefinicaoSQLArqui.And(x => arquivosSQLs.Contains(x.Cod));

                tab_definicoesSQLs = queryDefinicoesSQLs.AsExpandable().Where(filtroDefinicaoSQLArqui).ToList();
            }
            else
                tab_definicoesSQLs = queryDefinicoesSQLs.ToList();

            foreach (TAB_GeradorRelatoriosSQLs definicaoSQL in tab_definicoesSQLs)
            {
                _parametrosSQL.Clear();
                // Marker replacement fills _parametrosSQL as it runs, so it must come after the
                // Clear and before GerarTabela.
                string select = RetornaConsultaGeradorRelatorios(definicaoSQL.SQLConsulta, filtrosRelatorios, relatorioPersonalizado);

                // The rewritten query runs with the @ValorFiltro parameters collected for it.
                DataTable dt = _db.GerarTabela(select, "tab", _parametrosSQL.ToArray());

                // A null result adds no data source. An empty table is still added, so the
                // layout's dataset exists with no rows.
                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        if (dt.Columns.Contains("PageWidth"))
                        {
                            // Only the first row is read, and its text is converted with Round(5)
                            // into the page width given to the report.
                            _widthRelatorioPersonalizado = dt.Rows[0]["PageWidth"].ToString().Round(5);
                        }
                    }

                    // The definition's Nome is the name under which the layout's dataset receives
                    // this table.
                    _dataSources.Add(new MV_RelatorioDataSources
                    {
                        NomeDataSource = definicaoSQL.Nome,
                        Dados = dt
                    });
                }
            }

            // The report is read again by code only to check whether filter captions must be
            // printed.
            TAB_GeradorRelatorios gerador_relatorios = _db.TAB_GeradorRelatorios.Find(codGeradorRelatorios);

            if (gerador_relatorios.ImprimirFiltrosRelatorio)
            {
                // When no captions exist, an empty MV_Filtros table is still added, so a layout
                // that references it still gets a data source.
                if (_filtros.Count > 0)
                    _dataSources.Add(new MV_RelatorioDataSources
                    {
                        NomeDataSource = "MV_Filtros",
                        Dados = _filtros.ListToDataTable()
                    });
                else
                    _dataSources.Add(new MV_RelatorioDataSources
                    {
                        NomeDataSource = "MV_Filtros",
                        Dados = new DataTable()
                    });

            }
        }

        private string RetornaValorParametroRelatorio(MV_ValoresComponentes parametro, bool parametroTipoConsultaSql = false) 
        {
            // The description without spaces or accents names the field in validation errors.
            string nomeFiltro = parametro.Descricao.Replace(" ", "").RemoveAcentos(),
                   valor = string.Empty;

            // A null setting counts as the enum's default value. When the value is not asked on
            // screen, it is the first cell of the parameter's own query, or empty if that query
            // returns nothing.
            if(parametro.SolicitarParametroEmTela.GetValueOrDefault() == SolicitarParametroEmTela.Nao)
            {
                DataTable dt = _db.GerarTabela(parametro.ConsultaSQLParametro, "tab");

                if (dt != null && dt.Columns.Count > 0 && dt.Rows.Count > 0)
                {
                    valor = dt.Rows[0][0].ToString();
                }
            }
            else
            {
                switch (parametro.Componente)
                {
                    case ComponenteFiltrosParametros.Checkbox:
                        // For SQL the boolean goes in as its integer form; for a report parameter
                        // it goes in as the text True or False.
                        bool valorChecked = parametro.Valor.Bool();
                        if (parametroTipoConsultaSql)
                        {
                            int valorCheckedBit = valorChecked.Int();

                            valor = valorCheckedBit.ToString();
                        }
                        else
                            valor = valorChecked.ToString();

                        break;

                    case ComponenteFiltrosParametros.Data:
                        // Automatic routines leave dates empty. For SQL the date text is written
                        // inline inside CONVERT with style 103, the day/month/year format, not
                        // sent as a parameter.
                        if (!parametro.RotinasAutomaticas)
                        {
                            if (parametroTipoConsultaSql)
                            {
                                valor = "CONVERT(DATETIME, '" + parametro.Valor.Data() + "', 103) ";
                            }
                            else
                            {
                                valor = parametro.Valor;
                            }
                        }
                        break;

                    // Period and cost-center components produce an empty value here.
                    case ComponenteFiltrosParametros.Periodo:
                        break;

                    case ComponenteFiltrosParametros.RadioButton:
                        valor = parametro.Valor;
                        // A chosen radio value goes to the query as a single SQL parameter.
                        if (parametroTipoConsultaSql && !string.IsNullOrWhiteSpace(valor))
                            valor = ParametroSQL(valor);
                        break;

                    case ComponenteFiltrosParametros.Texto:
                        valor = parametro.Valor;

                        // A required text field that is blank stops generation, and the error
                        // names the field by nomeFiltro.
                        if (!parametro.Opcional && string.IsNullOrWhiteSpace(valor))
                            throw new RegraDeNegocioException("Valor não informado.", new AttributeValidation("", null, 0) { Name = nomeFiltro });

                        if (!string.IsNullOrWhiteSpace(valor))
                        {
                            switch (parametro.TipoCampo)
                            {
                                case TipoCampoFiltrosParametros.Alfanumerico:

                                    // Only alphanumeric text is quoted, with single quotes
                                    // doubled, and only for SQL. Numbers are written bare.
                                    if (parametroTipoConsultaSql)
                                        valor = "'" + valor.Replace("'", "''") + "'";
                                    break;

                                case TipoCampoFiltrosParametros.Inteiro:

                                    int intValor = valor.Int();

                                    valor = intValor.ToString();

                                    break;

                                case TipoCampoFiltrosParametros.Valor:
                                    // The decimal is printed in the current culture, then dots are
                                    // removed and the comma is made a dot. For example, a culture
                                    // that prints "1234,56" gives "1234.56".
                                    valor = valor.Decimal().ToString().Replace(".", "").Replace(",", ".");
                                    break;
                            }
                        }

                        break;

                    case ComponenteFiltrosParametros.ListaCentrosCusto:
                        break;

                    case ComponenteFiltrosParametros.ListaCRMProdutos:
                        valor = parametro.Valor;

                        if (!parametro.Opcional && string.IsNullOrWhiteSpace(valor))
                            throw new RegraDeNegocioException("Produto não informado.", new AttributeValidation("", null, 0) { Name = "Produto" });
                        if (parametroTipoConsultaSql && !string.IsNullOrWhiteSpace(valor))
                            valor = string.Join(",", valor.Split(',').Select(ParametroSQL));
                        break;

                    default:
                        // Any other component is treated as a comma list, handled like the CRM
                        // products list.
                        valor = parametro.Valor;
                        if (!parametro.Opcional && string.IsNullOrWhiteSpace(valor))
                            throw new RegraDeNegocioException("Valor não informado.", new AttributeValidation("", null, 0) { Name = nomeFiltro });
                        if (parametroTipoConsultaSql && !string.IsNullOrWhiteSpace(valor))
                            valor = string.Join(",", valor.Split(',').Select(ParametroSQL));

                        break;
                }

                //Acrescenta um espaco nos operador para nao gerar um erro no SQL
                if (parametroTipoConsultaSql)
                    valor += " ";
            }

            return valor;
        }

        // Each value of a # filter goes to the query as a parameter, one per item of a list
        private string ParametroSQL(string valor)
        {
            // The name comes from the list size, so names are unique within one query. For
            // example, the third value gives @ValorFiltro2.
            string nome = "@ValorFiltro" + _parametrosSQL.Count;
            _parametrosSQL.Add(new System.Data.SqlClient.SqlParameter(nome, valor));
            return nome;
        }

        private string RetornaConsultaGeradorRelatorios(string sqlConsulta, List<MV_ValoresComponentes> listaParametros, MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            string sql = string.Empty;

            //Set Language 'Brazilian' -> Correção para realizar a leitura das datas no SQL.
            sql = " Set Language 'Brazilian'; ";
            sql += Environment.NewLine;

            // The rewritten query follows the language setting on a new line.
            sql += AjustaFiltrosSQLConsulta(sqlConsulta, listaParametros, relatorioPersonalizado);

            return sql;
        }

        /// <summary>
        /// Rewrites the query in two passes over its current text. First come the $ markers, which
        /// must follow a space; then the # markers. Each piece after a split is located with
        /// IndexOf in the already rewritten text. The marker is cut out as "first", then the
        /// replacement, then "last". A marker with no matching filter is left in place.
        /// </summary>
        private string AjustaFiltrosSQLConsulta(string sqlConsulta, List<MV_ValoresComponentes> filtrosParametrosPersonalizados, MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            //comando para relatorio
            //$someText("teste")
            /*comando para outros tipos (tabelas temporarias)
             #someText("teste")
            */

            string filtroParametro,
                   linkFiltro = string.Empty;

            MV_ValoresComponentes filtroPersonalizado;

            int indexOfSQL, lastPosition, firstPositionParameter, countParameter;
            string first, textParameter, last;
            List<string> filtrosParametrosLista;

            // The first piece is the text before any marker, so the loop skips it by comparing
            // values.
            filtrosParametrosLista = sqlConsulta.Split(new string[] { " $" }, StringSplitOptions.RemoveEmptyEntries).ToList();

            foreach (string filtroParametrizadoLista in filtrosParametrosLista)
            {
                if (filtrosParametrosLista.First() != filtroParametrizadoLista)
                {
                    //obtem index do filtro no sqlConsulta
                    indexOfSQL = sqlConsulta.IndexOf(filtroParametrizadoLista);

                    filtroParametro = filtroParametrizadoLista.Split(new char[] { '(' })[0] + "(";
                    // indexOfSQL points just after "$", so "first" ends with the space that came
                    // before the marker.
                    first = sqlConsulta.Substring(0, indexOfSQL - 1);

                    //realiza um tratamento para verificar caso o filtro venha com ") no final do filtro                    
                    if (filtroParametrizadoLista.Contains('"'))
                    {
                        lastPosition = filtroParametrizadoLista.LastIndexOf('"') + indexOfSQL;
                        firstPositionParameter = indexOfSQL + filtroParametro.Length + 1;
                        countParameter = (lastPosition - indexOfSQL) - filtroParametro.Length - 1;

                        last = sqlConsulta.Substring(lastPosition + 2, sqlConsulta.Length - lastPosition - 2);
                        textParameter = '(' + sqlConsulta.Substring(firstPositionParameter, countParameter) + ')';
                    }
                    else
                    {
                        // The plain form $name(text) ends at the first ")" after the marker. For
                        // $FiltroUsuarioAtivo(p.CodUsuario) the argument is p.CodUsuario.
                        lastPosition = sqlConsulta.Substring(indexOfSQL, sqlConsulta.Length - indexOfSQL).IndexOf(")") + indexOfSQL;
                        firstPositionParameter = indexOfSQL + filtroParametro.Length;
                        countParameter = (lastPosition - indexOfSQL) - filtroParametro.Length;

                        last = sqlConsulta.Substring(lastPosition + 1, sqlConsulta.Length - lastPosition - 1);
                        textParameter = sqlConsulta.Substring(firstPositionParameter, countParameter);
                    }

                    filtroParametro = "$" + filtroParametro;

                    FiltrosParametrosPersonalizados filtrosParametrosPersonalizadosClass = new FiltrosParametrosPersonalizados(_db);

                    //Processo específico para o relatório de pedido/orçamento que executa via SQL direto
                    if (relatorioPersonalizado.Finalidade == GeradorRelatoriosFinalidade.TelaMenuExistente)
                    {
                        linkFiltro = filtrosParametrosPersonalizadosClass.RetornaFiltroPersonalizado(textParameter, null, false, relatorioPersonalizado);
                        sqlConsulta = first + linkFiltro + last;
                    }
                    else
                    {
                        /*Tratamento para os filtros "globais"
                          $FiltroVendedor - $FiltroEmpresa - $Natureza - $TabelaPreco
                         */
                        if (_palavrasReservadas.Where(x => x.Contains(filtroParametro)).FirstOrDefault() != null)
                        {
                            linkFiltro = RetornaFiltroPorPalavraReservada(textParameter, filtroParametro);
                            sqlConsulta = first + linkFiltro + last;
                        }
                        else
                        {
                            // The first filter whose Nome contains the marker is used.
                            filtroPersonalizado = filtrosParametrosPersonalizados.Where(x => x.Nome.Contains(filtroParametro)).FirstOrDefault();
                            /*Tratamento para os filtros que substituem palavras reservadas:
                             * Filtros: #someText - #somaInteiro - #someBit - #nothing
                             * Obs: Filtros #... Sao o mesmo que $... porem utilizado para tabelas temporarias diante
                             * do MV_RelatorioPersonalizado!
                             */
                            if (filtroPersonalizado != null)
                            {
                                linkFiltro = filtrosParametrosPersonalizadosClass.RetornaFiltroPersonalizado(textParameter, filtroPersonalizado, false, null);
                                // Only captions whose field and value are not already listed are
                                // added, so a filter used by several queries prints once.
                                _filtros.AddRange(filtrosParametrosPersonalizadosClass.RetornaFiltros().Where(x => !_filtros.Any(y => y.Campo == x.Campo && y.Valor == x.Valor)).ToList());
                                if (!string.IsNullOrWhiteSpace(filtroPersonalizado.Valor))
                                {
                                    sqlConsulta = first + linkFiltro + last;
                                }
                                else
                                {
                                    // A filter left empty becomes an always-true condition, so it
                                    // does not restrict the rows.
                                    sqlConsulta = first + "1 = 1" + last;
                                }
                            }
                        }
                    }
                }
            }

            // The second pass splits on every "#" and handles only the parenthesis form, ending at
            // the first ")".
            List<string> filtrosParametrosListaTemp = sqlConsulta.Split(new string[] { "#" }, StringSplitOptions.RemoveEmptyEntries).ToList();

            foreach (string filtroParametrizadoLista in filtrosParametrosListaTemp)
            {
                if (filtrosParametrosListaTemp.First() != filtroParametrizadoLista)
                {
                    indexOfSQL = sqlConsulta.IndexOf(filtroParametrizadoLista);
                    filtroParametro = filtroParametrizadoLista.Split(new char[] { '(' })[0] + "(";
                    first = sqlConsulta.Substring(0, indexOfSQL - 1);
                    lastPosition = sqlConsulta.Substring(indexOfSQL, sqlConsulta.Length - indexOfSQL).IndexOf(")") + indexOfSQL;
                    firstPositionParameter = indexOfSQL + filtroParametro.Length;
                    countParameter = (lastPosition - indexOfSQL) - filtroParametro.Length;
                    last = sqlConsulta.Substring(lastPosition + 1, sqlConsulta.Length - lastPosition - 1);

                    filtroParametro = "#" + filtroParametro;

                    filtroPersonalizado = filtrosParametrosPersonalizados.Where(x => x.Nome.Contains(filtroParametro)).FirstOrDefault();

                    if (filtroPersonalizado != null)
                    {
                        // The value is taken in SQL mode, so it becomes parameter names, a quoted
                        // literal, a number or a CONVERT call.
                        linkFiltro = RetornaValorParametroRelatorio(filtroPersonalizado, true);

                        // When the value is empty the marker text is left in the query.
                        if (!string.IsNullOrWhiteSpace(filtroPersonalizado.Valor))
                        {
                            sqlConsulta = first + linkFiltro + last;
                        }
                    }
                }
            }

            return sqlConsulta;
        }


        /// <summary>
        /// Needs the data already loaded by CarregarDados or CarregarDadosRotinasAutomaticas. It
        /// passes the layout, the data sources and any parameters and width to the viewer.
        /// </summary>
        public ReportViewer RetornaReport(bool enviaCodEmpresa, MV_RelatorioPersonalizado relatorioPersonalizado)
        {
            ReportViewer report = new ReportViewer();

            // No data means no data source at all, or only the MV_Filtros table.
            if (_dataSources.Count() == 0 || (_dataSources.Count() == 1 && _dataSources.FirstOrDefault().NomeDataSource.Equals("MV_Filtros")))
                throw new RegraDeNegocioException("Nenhum dado foi encontrado para gerar o relatório.");

            _dataSources.ForEach(x => report.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource(x.NomeDataSource, x.Dados)));

            if (enviaCodEmpresa)
                report.CodEmpresaLogo = _db.SessionUser.CodEmpresa.Int() > 0 ? _db.SessionUser.CodEmpresa.Int() : 1;

            report.ModoImpressao = relatorioPersonalizado.ModoImpressao;
            report.OrientacaoImpressao = OrientacaoImpressao.Retrato;
            report.ReportDefinition = _arquivoRelatorio;


            // Report parameters and width are set only when present, so the viewer's defaults
            // apply otherwise.
            if (_parametrosRelatorio.Count > 0)
                report.ReportParameter = _parametrosRelatorio;

            if (_widthRelatorioPersonalizado > 0)
                report.Width = _widthRelatorioPersonalizado;

            return report;
        }

        public byte[][] RetornaCSV()
        {

            // Same no-data rule as RetornaReport; MV_Filtros, when present, also becomes one of
            // the CSVs.
            if (_dataSources.Count() == 0 || (_dataSources.Count() == 1 && _dataSources.FirstOrDefault().NomeDataSource.Equals("MV_Filtros")))
                throw new RegraDeNegocioException("Nenhum dado foi encontrado para gerar o relatório.");

            List<byte[]> csvs = new List<byte[]>();
            _dataSources.ForEach(x => csvs.Add(CSVHelper.MontaCSV(x.Dados)));

            return csvs.ToArray();
        }

        /*AJUSTE PARA NORMB-315 - INICIO*/
        public byte[] GerarBytes(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios, ModoImpressao modoImpressao)
        {
            // The automatic path has no exception handling, so errors reach the caller unchanged.
            // In TXT mode only the first CSV is returned.
            if(modoImpressao == ModoImpressao.TXT)
            {
                byte[][] csv = GerarRelatorioCSV(tabRotinasAutomaticasEnvioRelatorios);
                foreach(byte[] bytes in csv)
                    return bytes;
            }
            else
            {
                ReportViewer relatorio = GerarRelatorio(tabRotinasAutomaticasEnvioRelatorios, modoImpressao);
                return relatorio.GerarBytes();
            }
            
            return null;
        }

        private ReportViewer GerarRelatorio(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios, ModoImpressao modoImpressao)
        {
            CarregarDadosRotinasAutomaticas(tabRotinasAutomaticasEnvioRelatorios, modoImpressao);
            // The automatic path sends false, so no logo company is set, and it passes a report
            // carrying only the print mode.
            return RetornaReport(false, new MV_RelatorioPersonalizado() { ModoImpressao = modoImpressao });
        }

        private byte[][] GerarRelatorioCSV(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios)
        {
            CarregarDadosRotinasAutomaticas(tabRotinasAutomaticasEnvioRelatorios, ModoImpressao.TXT);
            return RetornaCSV();
        }

        /// <summary>
        /// Follows the routine's file to its version and report. The layout is read by the
        /// routine's CodGeradorArquivos, while the version comes from the file's own link.
        /// </summary>
        private void CarregarDadosRotinasAutomaticas(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios, ModoImpressao modoImpressao)
        {
            TAB_GeradorRelatorios geradorRelatorios = new PesquisarConfiguracoes(_db).Pesquisar(tabRotinasAutomaticasEnvioRelatorios.TAB_GeradorRelatoriosArquivos.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios.GetValueOrDefault());

            var geradorRelatoriosVersoes = _db.TAB_GeradorRelatoriosVersoes.Where(x => x.Cod == tabRotinasAutomaticasEnvioRelatorios.TAB_GeradorRelatoriosArquivos.CodGeradorRelatoriosVersoes).FirstOrDefault();

            RealizaValidacoes(geradorRelatorios, geradorRelatoriosVersoes, modoImpressao);

            if (modoImpressao != ModoImpressao.TXT)
            {
                TAB_GeradorRelatoriosArquivos tab_arquivoGeradorRelatorio = new PesquisarArquivos(_db).Pesquisar(tabRotinasAutomaticasEnvioRelatorios.CodGeradorArquivos);
                _arquivoRelatorio = tab_arquivoGeradorRelatorio.ArquivoBytes;
            }

            if (_arquivoRelatorio == null && modoImpressao != ModoImpressao.TXT)
                throw new RegraDeNegocioException("Arquivo do relatório não encontrado para gerar o relatório.");

            // This fills the same fields as the screen path, from values stored with the routine.
            RecuperaParametros(tabRotinasAutomaticasEnvioRelatorios);
        }

        private void RecuperaParametros(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios)
        {
            List<MV_ValoresComponentes> filtrosParametrosPersonalizados, parametrosRelatorio;

            List<int> arquivosSQLs = _db.TAB_GeradorRelatoriosArquivosSQLs.Where(gras => gras.CodGeradorRelatoriosArquivos == tabRotinasAutomaticasEnvioRelatorios.CodGeradorArquivos).Select(gras => gras.CodGeradorRelatoriosSQLs).ToList();

            // The definitions are read from the table by version code, not through the version's
            // collection.
            var queryDefinicoesSQLs = _db.TAB_GeradorRelatoriosSQLs.Where(defs => defs.CodGeradorRelatoriosVersoes == tabRotinasAutomaticasEnvioRelatorios.TAB_GeradorRelatoriosArquivos.CodGeradorRelatoriosVersoes).AsQueryable();

            // The routine's stored values are joined on the server. Report parameters with an
            // empty stored value are left out, so they never reach the viewer.
            parametrosRelatorio = _db.TAB_FiltrosParametrosPersonalizados.Join(_db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros, fp => fp.Cod, erfp => erfp.CodFiltrosParametrosPersonalizados, (fp, erfp) => new { fp, erfp })
                                    .Where(x => x.erfp.CodRotinasAutomaticasEnvioRelatorios == tabRotinasAutomaticasEnvioRelatorios.Cod && (int?)x.fp.TipoParametro == (int)TipoParametroFiltrosParametros.ParametroRelatorio && x.fp.TipoRegistro == TipoRegistroFiltrosParametros.Parametro && x.erfp.Valor != string.Empty).Select(x => new MV_ValoresComponentes
                                    {
                                        Nome = x.fp.Nome,
                                        Componente = x.fp.Componente,
                                        Descricao = x.fp.Descricao,
                                        MultiplaEscolha = x.fp.PermiteMultiplaSelecaoItens,
                                        Opcional = x.fp.Opcional,
                                        Operacao = x.fp.Operacao,
                                        TipoCampo = x.fp.TipoCampo,
                                        Valor = x.erfp.Valor,
                                        RotinasAutomaticas = true,
                                        SolicitarParametroEmTela = x.fp.SolicitarParametroEmTela,
                                        ConsultaSQLParametro = x.fp.ConsultaSQLParametro
                                    }).ToList();
            
            // Unlike the parameters, filters are kept even with empty values.
            // SolicitarParametroEmTela is not filled, so a # marker reads it as null.
            filtrosParametrosPersonalizados = _db.TAB_FiltrosParametrosPersonalizados.Join(_db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros, fp => fp.Cod, erfp => erfp.CodFiltrosParametrosPersonalizados, (fp, erfp) => new { fp, erfp })
                                    .Where(x => x.erfp.CodRotinasAutomaticasEnvioRelatorios == tabRotinasAutomaticasEnvioRelatorios.Cod && (x.fp.TipoRegistro == TipoRegistroFiltrosParametros.Filtro || (int?)x.fp.TipoParametro == (int)TipoParametroFiltrosParametros.ParametroConsultaSQL )).Select(x => new MV_ValoresComponentes
                                    {
                                        Nome = x.fp.Nome,
                                        Componente = x.fp.Componente,
                                        Descricao = x.fp.Descricao,
                                        MultiplaEscolha = x.fp.PermiteMultiplaSelecaoItens,
                                        Opcional = x.fp.Opcional,
                                        Operacao = x.fp.Operacao,
                                        TipoCampo = x.fp.TipoCampo,
                                        Valor = x.erfp.Valor,
                                        RotinasAutomaticas = true
                                    }).ToList();

            // NovaTelaMenu sends $ markers through the reserved-word and custom-filter handling
            // instead of the existing-menu-screen handling.
            MV_RelatorioPersonalizado relatorioPersonalizado = new MV_RelatorioPersonalizado() { Finalidade = GeradorRelatoriosFinalidade.NovaTelaMenu };

            //Realiza a chamada da carga de datasources (para utilizar no relatório) e parametros (para baixar o arquivo customizado)
            CarregaDataSourcesEParametros(parametrosRelatorio, filtrosParametrosPersonalizados, arquivosSQLs, queryDefinicoesSQLs, tabRotinasAutomaticasEnvioRelatorios.TAB_GeradorRelatoriosArquivos.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios.GetValueOrDefault(), relatorioPersonalizado);
        }
        /*AJUSTE PARA NORMB-315 - FIM*/
    }
}
