/*
 * Loads payment returns from payment intermediaries rather than from bank boleto APIs, and
 * converts them into MV_Titulos for the same return processing used elsewhere.
 * CarregarRetornosPulsarPay checks that its module is enabled, builds an intermediary Configuracao
 * from the bank record, and delegates the loading to Retorno.CarregarRetorno, then saves the API
 * token held by that Retorno. CarregarRetornosModoBank needs no external call: it reads Pix
 * confirmations recorded by webhook for the bank and period, and maps each one to a settled title.
 * Both methods depend on the constructor having ensured a bank record.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.IntermediadoresPagamentosRetornos
{
    public class IntermediadoresPagamentosRetornos
    {
        #region Propriedades

        private DataBaseEntities _db;
        private MV_Filtros _filtros;

        #endregion Propriedades

        #region Construtores

        public IntermediadoresPagamentosRetornos(MV_Filtros filtros, DataBaseEntities db = null)
        {
            // Without a supplied context a new DataBaseEntities is created, and it is the one used
            // for the plan check and for saving the token.
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
            if (_filtros.TAB_Bancos == null)
                throw (new RegraDeNegocioException("Banco não encontrado para carregar o retorno."));
        }

        #endregion Construtores

        #region Métodos

        public List<MV_Titulos> CarregarRetornosPulsarPay()
        {
            List<MV_Titulos> retorno = new List<MV_Titulos>();
            
            // The module check runs before anything else, so a disabled plan throws before any
            // request is built.
            if (!_db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoPulsarPay))
                throw new RegraDeNegocioException("O módulo de Integração PulsarPay não está habilitado.");

            if (_filtros.TAB_Bancos != null)
            {
                try
                {
                    // The intermediary credentials and the environment come from the bank record's
                    // IntermediadorPagamento* columns, and the stored environment number is
                    // converted to TipoDeAmbiente.
                    Configuracao configuracao = new Configuracao
                    {
                        IntermediadorPagamento = Jalritor.Integracoes.IntermediadorPagamento.Entidades.TipoDeIntermediadorPagamento.PulsarPay,
                        TokenAPI = ConversorHelper.String(_filtros.TAB_Bancos.IntermediadorPagamentoTokenAPI),
                        Token = ConversorHelper.String(_filtros.TAB_Bancos.IntermediadorPagamentoToken),
                        Senha = ConversorHelper.String(_filtros.TAB_Bancos.IntermediadorPagamentoSenha),
                        TipoAmbiente = ConversorHelper.Int(_filtros.TAB_Bancos.IntermediadorPagamentoTipoAmbiente).RetornaEnum<TipoDeAmbiente>()
                    };

                    Dictionary<string, object> filtros = new Dictionary<string, object>();
                    // Each date filter is added only when its string is not blank, and is reparsed
                    // into yyyy-MM-dd. The page size is fixed at "1000" items.
                    if (!string.IsNullOrWhiteSpace(_filtros.DataInicial)) filtros.Add("filtrar_data_pago_inicial", ConversorHelper.Date(_filtros.DataInicial).ToString("yyyy-MM-dd"));
                    if (!string.IsNullOrWhiteSpace(_filtros.DataFinal)) filtros.Add("filtrar_data_pago_final", ConversorHelper.Date(_filtros.DataFinal).ToString("yyyy-MM-dd"));
                    filtros.Add("itens_por_pagina", "1000");

                    Boleto.Cobranca.Retorno.Retorno retornoBoleto = new Jalritor.Boleto.Cobranca.Retorno.Retorno();
                    // The status list limits the load to the two status IDs named in the inline
                    // comments.
                    retorno = retornoBoleto.CarregarRetorno(new MV_FiltrosParametros
                    {
                        TipoRetorno = Jalritor.Boleto.Cobranca.Retorno.TipoRetorno.IntermediadorPagamentos,
                        UpdatePanel = _filtros.UpdatePanel,
                        ConfiguracaoIntermediadorPagamentos = configuracao,
                        FiltrosIntermediadorPagamentos = filtros,
                        StatusBoletoIDs = new List<int>()
                        {
                            1, // PULSARPAY_COBRANCA_CRIADA
                            3 // PULSARPAY_COBRANCA_PAGA 
                        }
                    });

                    //Grava token caso ele tenha sido atualizado durante o processo...
                    new GravarBancos(_db).AtualizarIntermediadorPagamentoTokenAPI(_filtros.TAB_Bancos.Cod, retornoBoleto.IntermediadorPagamentoTokenAPI);
                }
                catch (RegraDeNegocioException erro)
                {
                    // Business exceptions are rethrown with the same message and the original as
                    // inner exception, while any other exception type propagates unchanged.
                    throw (new RegraDeNegocioException(erro.Message, erro));
                }
            }

            return retorno;
        }

        public List<MV_Titulos> CarregarRetornosModoBank()
        {
            List<MV_Titulos> retorno = new List<MV_Titulos>();

            // Confirmed Pix records are queried directly, with no intermediary request and no
            // module check.
            ConsultarPixConfirmadoWebhook consultar = new ConsultarPixConfirmadoWebhook(null);
            FiltrosConsulta filtros = new FiltrosConsulta();

            // Both period ends are required here, unlike the PulsarPay load, where a blank date
            // just drops that filter.
            if (string.IsNullOrWhiteSpace(_filtros.DataInicial))
                throw new RegraDeNegocioException("Data inicial do período não informado.");
            if (string.IsNullOrWhiteSpace(_filtros.DataFinal))
                throw new RegraDeNegocioException("Data final do período não informado.");

            // The query is limited to this bank's Cod and the two parsed dates.
            filtros.CodBancos = _filtros.TAB_Bancos.Cod;
            filtros.DataInicial = ConversorHelper.Date(_filtros.DataInicial);
            filtros.DataFinal = ConversorHelper.Date(_filtros.DataFinal);

            List<MV_PixConfirmadoWebhook> registros = consultar.Consultar(filtros);
            if (registros.Count > 0)
            {
                foreach (var reg in registros)
                {
                    // Each Pix record becomes a settled "Liquidação" title with no nosso número
                    // and no fee. Its amount goes into ValorPago and ValorRecebido, with null read
                    // as 0, while Valor stays 0 and every date field takes the record's Data.
                    var titulo = new MV_Titulos
                    {
                        Baixa = true,
                        TipoRetorno = "Liquidação",
                        NossoNumero = string.Empty,
                        ValorTarifa = 0.00M,
                        DataPagamentoBoleto = reg.Data,
                        ValorPago = reg.Valor ?? 0.00M,
                        IDTransacaoPix = reg.IDTransacaoPix,
                        DataCredito = reg.Data,
                        DataTarifa = reg.Data,
                        Cliente = reg.NomePagador,
                        Valor = 0.00M,
                        ValorRecebido = reg.Valor ?? 0.00M,
                        DataVencimento = null,
                        DataPagamento = reg.Data,
                        DataOcorrencia = reg.Data
                    };

                    retorno.Add(titulo);
                }
            }
            else
                throw new RegraDeNegocioException("Não foi encontrada nenhuma cobrança Pix paga no período informado.").asWarning();

            return retorno;

        }

        #endregion Métodos
    }
}
