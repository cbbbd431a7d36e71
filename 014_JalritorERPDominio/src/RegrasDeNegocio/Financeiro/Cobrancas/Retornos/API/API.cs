/*
 * Builds the connection settings and query filters that fetch boleto payment returns from a bank's
 * API, then hands both to Retorno.CarregarRetorno, which produces the MV_Titulos list. The
 * MV_Filtros given to the constructor supplies the bank record (TAB_Bancos) and the period strings
 * DataInicial and DataFinal, and a filter without a bank is rejected there. CarregarRetornosAPI
 * fills the bank-independent parts of a Configuracao and then calls RetornaFiltrosAPI. That method
 * returns the per-bank filter dictionary and also changes the same Configuracao: it can refresh
 * the stored transaction key and, for BANCOOB, load a company certificate from the database.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.API
{
    /// <summary>
    /// Each instance is bound to one bank record taken from the filter at construction, and every
    /// method reads it from _filtros.
    /// </summary>
    public class API
    {
        #region Propriedades 
        DataBaseEntities _db;
        MV_Filtros _filtros;
        #endregion Propriedades 

        #region Construtores 

        /// <summary>
        /// Contrutor da classe de Retorno Pagamentos de Boletos API
        /// </summary>
        /// <param name="filtros">Entidade utilizada para filtrar os retornos, essa entidade deve conter as informações necessárias para filtrar os retornos</param> 
        public API(MV_Filtros filtros, DataBaseEntities db = null)
        {
            // Without a supplied context a new DataBaseEntities is created, and its SessionUser is
            // what decides the environment in CarregarRetornosAPI.
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
            // Checking here lets the methods below read _filtros.TAB_Bancos without a null test.
            if (_filtros.TAB_Bancos == null)
                throw (new RegraDeNegocioException("Banco não encontrado para carregar o retorno."));
        }

        #endregion Construtores 

        #region Metodos 

        /// <summary>
        /// Metodo responsavel por carregar os registros dos retornos pela API dos bancos  
        /// </summary>
        /// <returns>List<MV_Titulos></returns>
        public List<MV_Titulos> CarregarRetornosAPI()
        {
            Configuracao configuracoes = new Configuracao();

            // Only the session whose CodigoCliente equals EnumCodigoClienteFixo.EmpresaJalvoTro
            // talks to the homologation environment; every other client goes to production.
            if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                configuracoes.Ambiente = Ambiente.Homologacao;
            else
                configuracoes.Ambiente = Ambiente.Producao;

            configuracoes.URLAPIOAuth = _filtros.TAB_Bancos.URLAPIOAuth;
            configuracoes.URLAPIBoletos = _filtros.TAB_Bancos.URLAPIBoletos;
            configuracoes.TokenBasic = _filtros.TAB_Bancos.TokenBasic;
            // A missing NumeroBanco becomes 0 before BancoHelper maps it to the NumeroBanco enum
            // that RetornaFiltrosAPI switches on.
            configuracoes.Banco = Util.UI.BancoHelper.PegaCodigoBancoEnumerado(_filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault());
            configuracoes.DeveloperApplicationKey = _filtros.TAB_Bancos.DeveloperApplicationKey;

            // The key data stored on the bank record seeds the authentication, and a null expiry
            // date is carried as DateTime.MinValue.
            configuracoes.Autenticacao = new Autenticacao()
            {
                DataExpiracaoChaveTransacao = _filtros.TAB_Bancos.DataExpiracaoChaveTransacao.HasValue ? _filtros.TAB_Bancos.DataExpiracaoChaveTransacao.Value : DateTime.MinValue,
                ChaveTransacao = _filtros.TAB_Bancos.ChaveTransacao,
                AtualizacaoChaveTransacao = _filtros.TAB_Bancos.AtualizacaoChaveTransacao
            };

            // This call must come before CarregarRetorno because it also writes bank-specific
            // fields into configuracoes (convenio, agency, credentials, certificate, refreshed
            // key), and the same object is passed on below.
            Dictionary<string, object> filtros = RetornaFiltrosAPI(configuracoes);

            Retorno retorno = new Retorno();

            return retorno.CarregarRetorno(new MV_FiltrosParametros()
            {
                TipoRetorno = TipoRetorno.API,
                UpdatePanel = _filtros.UpdatePanel,
                ConfiguracaoAPI = configuracoes,
                FiltrosAPI = filtros
            });
        }

        /// <summary>
        /// Metodo responsavel por carregar de acordo com o banco escolhido, os itens necessarios para filtrar retornos via API. 
        /// </summary>
        /// <param name="configuracao">Configuração's da API</param>
        /// <returns>Dictionary<string, object></returns>
        private Dictionary<string, object> RetornaFiltrosAPI(Configuracao configuracao)
        {
            // When the bank flag is set, the generic Cobranca* columns are read; otherwise the
            // bank-specific columns (BBConvenio, Sicredi*, SicoobCodigoCedente, CredisisConvenio)
            // are used.
            bool usaCampoGenerico = _filtros.TAB_Bancos.CobrancaUsaCamposGenericos.GetValueOrDefault();
            Dictionary<string, object> listaFiltrosAPI = new Dictionary<string, object>();

            switch (configuracao.Banco)
            {
                case Util.UI.BancoHelper.NumeroBanco.BCODOBRASIL:
                    configuracao.Convenio = ConversorHelper.Int(usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaConvenio : _filtros.TAB_Bancos.BBConvenio);
                    listaFiltrosAPI.Add("agenciaBeneficiario", _filtros.TAB_Bancos.Agencia);
                    listaFiltrosAPI.Add("contaBeneficiario", _filtros.TAB_Bancos.Conta);
                    // Every slash in the period strings is replaced with a dot, so the dates are
                    // sent in dotted form in this case only.
                    listaFiltrosAPI.Add("dataInicioMovimento", _filtros.DataInicial.Replace("/", "."));
                    listaFiltrosAPI.Add("dataFimMovimento", _filtros.DataFinal.Replace("/", "."));
                    configuracao.DeveloperApplicationKey = _filtros.TAB_Bancos.DeveloperApplicationKey;
                    break;
                case Util.UI.BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:

                    string codigoCedente = (usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaCodigoCedente : _filtros.TAB_Bancos.SicrediCodigoCedente);
                    int versaoAPI = ConversorHelper.Int(usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaVersaoAPI : _filtros.TAB_Bancos.SicrediVersaoAPI);
                    // Agency, posto, cedente and login credentials go into configuracao, not the
                    // dictionary, and must be set before the key refresh below, which receives
                    // this configuracao.
                    configuracao.Agencia = _filtros.TAB_Bancos.Agencia;
                    configuracao.Posto = (usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaPosto : _filtros.TAB_Bancos.SicrediPosto);
                    configuracao.Cedente = codigoCedente;
                    configuracao.Login = _filtros.TAB_Bancos.LoginAPI;
                    configuracao.Senha = _filtros.TAB_Bancos.SenhaAPI;
                    // This enum value is always overwritten by the branch below: a stored version
                    // of 1 gives VersaoAPI1, and any other number, such as 2 or 3, gives
                    // VersaoAPI2.
                    configuracao.VersaoAPISicredi = versaoAPI.RetornaEnum<VersaoAPISicredi>();

                    // An invalid stored key is replaced by the Autenticacao returned from
                    // GravarBancos.AtualizarChaveTransacao for this bank's Cod, and later requests
                    // use that result.
                    if (!configuracao.Autenticacao.ChaveValida)
                        configuracao.Autenticacao = new GravarBancos(_db).AtualizarChaveTransacao(_filtros.TAB_Bancos.Cod, configuracao, false);

                    // Version 1 filters a date range by liquidation date, while the other branch
                    // asks for a single day.
                    if (versaoAPI == 1)
                    {
                        configuracao.VersaoAPISicredi = VersaoAPISicredi.VersaoAPI1;
                        listaFiltrosAPI.Add("dataInicio", _filtros.DataInicial);
                        listaFiltrosAPI.Add("dataFim", _filtros.DataFinal);
                        listaFiltrosAPI.Add("tipoData", "DATA_LIQUIDACAO");
                    }
                    else
                    {
                        configuracao.VersaoAPISicredi = VersaoAPISicredi.VersaoAPI2;

                        // Only DataInicial is used in this branch, so any DataFinal in the filter
                        // is ignored and the query covers one day.
                        DateTime dataInicial = ConversorHelper.Date(_filtros.DataInicial);

                        listaFiltrosAPI.Add("codigoBeneficiario", codigoCedente);
                        listaFiltrosAPI.Add("dia", dataInicial.ToString("dd/MM/yyyy"));
                    }
                    break;
                case Util.UI.BancoHelper.NumeroBanco.BANCOINTER:
                    configuracao.Login = _filtros.TAB_Bancos.LoginAPI;
                    configuracao.Senha = _filtros.TAB_Bancos.SenhaAPI;

                    // The fee posting date type from the bank record is stored as an int on the
                    // configuration. The key refresh below again comes after the credentials are
                    // set.
                    configuracao.TipoDataLancamentoTarifa = ConversorHelper.Int(_filtros.TAB_Bancos.TipoDataLancamentoTarifa);

                    if (!configuracao.Autenticacao.ChaveValida)
                        configuracao.Autenticacao = new GravarBancos(_db).AtualizarChaveTransacao(_filtros.TAB_Bancos.Cod, configuracao, false);
                    listaFiltrosAPI.Add("dataInicio", _filtros.DataInicial);
                    listaFiltrosAPI.Add("dataFim", _filtros.DataFinal);
                    // The first page ("0") is requested with the size given below, and no further
                    // pages are requested here.
                    listaFiltrosAPI.Add("page", "0");
                    listaFiltrosAPI.Add("size", "99999999");
                    break;
                case Util.UI.BancoHelper.NumeroBanco.BANCOOB:
                    {
                        // The period is checked before any database work: a difference of 3 days
                        // throws, and a difference of 2 passes. This is a plain Exception, not a
                        // RegraDeNegocioException.
                        int diasConsulta = DateHelper.DateDiff(DateHelper.DateInterval.Day, ConversorHelper.Date(_filtros.DataInicial), ConversorHelper.Date(_filtros.DataFinal));
                        if (diasConsulta > 2)
                            throw new Exception("As consultas da API estão limitadas em um período máximo de 2 dias.");

                        int codEmpresas = 0;

                        StringBuilder select = new StringBuilder();
                        select.Clear();
                        // The query finds the company whose CNPJ digits match the bank's
                        // CNPJCedente and skips companies with an empty CNPJ. With the LEFT JOIN
                        // and ISNULL, a bank with no match yields 0 instead of no row.
                        select.Append(" SELECT TOP 1 ISNULL(em.Cod, 0) AS CodEmpresa ");
                        select.Append(" FROM TAB_Bancos bc ");
                        select.Append(" LEFT JOIN TAB_Empresas em on dbo.FUN_SomenteNumeros(em.CNPJ) = dbo.FUN_SomenteNumeros(bc.CNPJCedente) ");
                        select.Append(" AND len(dbo.FUN_SomenteNumeros(em.CNPJ)) > 0 ");
                        select.Append(" WHERE bc.Cod = " + _filtros.TAB_Bancos.Cod);

                        System.Data.DataTable dtEmpresa = _db.GerarTabela(select.ToString(), "tab");
                        if (dtEmpresa.Rows.Count > 0)
                            codEmpresas = ConversorHelper.Int(dtEmpresa.Rows[0]["CodEmpresa"]);

                        // A result of 0 from the CNPJ match falls back to the first company linked
                        // to the bank in TAB_BancosEmpresas, and a null link also counts as 0.
                        if (codEmpresas == 0)
                            codEmpresas = _db.TAB_BancosEmpresas.Where(x => x.CodBancos == _filtros.TAB_Bancos.Cod).Select(x => x.CodEmpresas ?? 0).FirstOrDefault();

                        // If neither lookup finds a company, this throws, because the certificate
                        // below is looked up per company.
                        if (codEmpresas == 0)
                            throw (new RegraDeNegocioException("Empresa não informada corretamente no cadastro do banco."));

                        string senha = _db.TAB_Empresas.Where(x => x.Cod == codEmpresas).Select(x => x.SenhaCertificadoDigital).FirstOrDefault();

                        // The certificate is placed on configuracao before the key refresh, so
                        // AtualizarChaveTransacao receives it together with the rest of the
                        // configuration.
                        configuracao.Certificado = CertificadoDigitalHelper.Retorna(codEmpresas, senha);

                        if (!configuracao.Autenticacao.ChaveValida)
                            configuracao.Autenticacao = new GravarBancos(_db).AtualizarChaveTransacao(_filtros.TAB_Bancos.Cod, configuracao, false);

                        configuracao.TipoDataLancamentoTarifa = ConversorHelper.Int(_filtros.TAB_Bancos.TipoDataLancamentoTarifa);

                        DateTime dataInicial = ConversorHelper.Date(_filtros.DataInicial);
                        DateTime dataFinal = ConversorHelper.Date(_filtros.DataFinal);

                        // The dictionary gets the client number, from the generic or
                        // SicoobCodigoCedente column, and both dates reformatted as yyyy-MM-dd.
                        listaFiltrosAPI.Add("numeroCliente", (usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaCodigoCedente : _filtros.TAB_Bancos.SicoobCodigoCedente));
                        listaFiltrosAPI.Add("dataInicio", dataInicial.ToString("yyyy-MM-dd"));
                        listaFiltrosAPI.Add("dataFim", dataFinal.ToString("yyyy-MM-dd"));
                    }
                    break;
                case Util.UI.BancoHelper.NumeroBanco.CREDISISCENTRALDECOOPERATIVASDECREDITO:
                    // The period strings are passed on exactly as they came in the filter, and
                    // only the convenio is added to the configuration.
                    listaFiltrosAPI.Add("dataInicio", _filtros.DataInicial);
                    listaFiltrosAPI.Add("dataFim", _filtros.DataFinal);
                    configuracao.Convenio = ConversorHelper.Int(usaCampoGenerico ? _filtros.TAB_Bancos.CobrancaConvenio : _filtros.TAB_Bancos.CredisisConvenio);
                    break;
                case Util.UI.BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    // For ITAUUNIBANCO and BCODOESTADODORS the load stops with a warning that
                    // points the user to the CNAB file import instead.
                    throw (new RegraDeNegocioException("O Banco Itaú não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.").asWarning());

                case Util.UI.BancoHelper.NumeroBanco.BCODOESTADODORS:
                    throw (new RegraDeNegocioException("O Banco Banrisul não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.").asWarning());

                // Any other bank gets an empty dictionary and a configuration holding only the
                // values set in CarregarRetornosAPI.
                default:
                    break;
            }

            return listaFiltrosAPI;
        }


        #endregion Metodos 
    }
}
