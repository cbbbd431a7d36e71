/*
 * Builds a bank-statement import configuration from the user's filters and session, then hands it
 * to the integration library's ConciliacaoBancaria and returns whatever BuscarExtrato yields.
 * Importar always calls RetornaConfiguracao first. That method picks the environment from the
 * session client code and converts the date range. It then looks up the bank's reconciliation
 * settings through PesquisarBancos and copies the bank, credentials, URLs, account number and Pix
 * grouping flag into the configuration. Every query runs on the single context held in _db.
 */
using Evvavex.Util;
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.Integracoes.ConciliacaoBancaria;
using Jalritor.Integracoes.ConciliacaoBancaria.Entidades;
using static Jalritor.Integracoes.ConciliacaoBancaria.Enumerados;
using Jalritor.Util;
using Jalritor.Util.API;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoBancaria.Importacao
{
    public class ImportarAPI
    {
        private DataBaseEntities _db;

        public ImportarAPI(DataBaseEntities db)
        {
            // A null argument makes the instance create its own context, so callers without one
            // can still use the class.
            _db = db ?? new DataBaseEntities();
        }

        public List<ConciliacaoBancariaDadosRetorno> Importar(MV_ConciliacaoBancariaAPIFiltros conciliacaoBancariaAPI)
        {
            // The configuration must be complete before the integration object is built, because
            // its constructor receives it.
            ConciliacaoBancariaConfiguracao conciliacaoBancariaConfiguracao = RetornaConfiguracao(conciliacaoBancariaAPI);
            Jalritor.Integracoes.ConciliacaoBancaria.ConciliacaoBancaria importarConciliacaoBancaria = new Jalritor.Integracoes.ConciliacaoBancaria.ConciliacaoBancaria(conciliacaoBancariaConfiguracao);

            return importarConciliacaoBancaria.BuscarExtrato();
        }

        private ConciliacaoBancariaConfiguracao RetornaConfiguracao(MV_ConciliacaoBancariaAPIFiltros conciliacaoBancariaAPIFiltros)
        {
            ConciliacaoBancariaConfiguracao conciliacaoBancariaConfiguracao = new ConciliacaoBancariaConfiguracao();

            PesquisarBancos pesquisarBancos = new PesquisarBancos(_db);

            // Only one fixed client code runs against homologation; every other session client is
            // sent to production, which also decides below whether a certificate is loaded.
            if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                conciliacaoBancariaConfiguracao.Ambiente = Ambiente.Homologacao;
            else
                conciliacaoBancariaConfiguracao.Ambiente = Ambiente.Producao;

            conciliacaoBancariaConfiguracao.DataInicial = ConversorHelper.Date(conciliacaoBancariaAPIFiltros.DataInicial);
            conciliacaoBancariaConfiguracao.DataFinal = ConversorHelper.Date(conciliacaoBancariaAPIFiltros.DataFinal);

            // When no bank data is found, the configuration returns with only the environment and
            // dates set, and it is still passed on to the integration.
            var dadosBanco = pesquisarBancos.PesquisarDadosConciliacaoBancaria(conciliacaoBancariaAPIFiltros.CodBancos);

            if (dadosBanco != null)
            {
                conciliacaoBancariaConfiguracao.Banco = pesquisarBancos.RetornaBancoConciliacaoAPI(dadosBanco.NumeroBanco);
                conciliacaoBancariaConfiguracao.ClientId = dadosBanco.DeveloperApplicationKey;
                conciliacaoBancariaConfiguracao.UrlAPIAutenticacaoExtratoBancario = dadosBanco.URLAPIOAuth;
                conciliacaoBancariaConfiguracao.UrlAPIExtratoBancario = dadosBanco.URLAPIExtratoBancario;
                // Account and check digit are joined with no separator, so Conta "12345" and
                // DigitoConta "6" give "123456".
                conciliacaoBancariaConfiguracao.NumeroContaCorrente = $"{dadosBanco.Conta}{dadosBanco.DigitoConta}";

                if (conciliacaoBancariaConfiguracao.Ambiente == Ambiente.Producao)
                {
                    string senhaCertificadoDigital = string.Empty;

                    // A certificate is attached only in production and only for Sicoob, so other
                    // banks and homologation runs leave Certificado unset.
                    if (conciliacaoBancariaConfiguracao.Banco == Banco.Sicoob)
                    {
                        // The password comes from the company whose Cod matches CodEmpresas; if no
                        // row matches, FirstOrDefault gives null and that null goes to
                        // CertificadoDigitalHelper.Retorna.
                        senhaCertificadoDigital = _db.TAB_Empresas.Where(emp => emp.Cod == conciliacaoBancariaAPIFiltros.CodEmpresas).Select(emp => emp.SenhaCertificadoDigital).FirstOrDefault();
                        conciliacaoBancariaConfiguracao.Certificado = CertificadoDigitalHelper.Retorna(conciliacaoBancariaAPIFiltros.CodEmpresas, senhaCertificadoDigital);
                    }
                }
                // This is set for every bank that is found, in either environment.
                conciliacaoBancariaConfiguracao.AgruparLancamentosPix = ConversorHelper.Bool(dadosBanco.AgruparLancamentosPix);
            }

            return conciliacaoBancariaConfiguracao;
        }
    }
}
