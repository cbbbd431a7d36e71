/*
 * Exposes the PulsarPay operations to the rest of the integration, with all classes sharing one
 * Configuracao so that a token refreshed by any step is seen by the next. GerarBoleto runs the
 * full emission sequence: check the customer for divergences, create or update it when needed,
 * fetch one hash, and then emit the boleto. The other methods delegate to single-purpose classes.
 * Each operation method turns any exception into a RegraDeNegocioException that carries only the
 * message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class PulsarPay
    {
        private Configuracao configuracao;

        internal PulsarPay(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        internal Boleto GerarBoleto(Boleto boleto)
        {
            try
            {
                // The divergence check runs first, so a mismatched customer stops emission before
                // anything is created or updated.
                new IntegrarCliente(configuracao).VerificarDadosDivergentes(boleto.Cliente);

                if (boleto.Cliente.CodigoClientePulsarPay > 0)
                {
                    // An existing customer is resent as an update only when it changed after its
                    // last integration.
                    if (boleto.Cliente.DataUltimaAlteracao > boleto.Cliente.DataUltimaIntegracaoPulsarPay)
                    {
                        boleto.Cliente.Edit = true;
                        new IntegrarCliente(configuracao).Integrar(boleto.Cliente);
                        boleto.Cliente.Integrado = true;
                    }
                }
                else
                {
                    // A customer without a PulsarPay id is sent with its current Edit value, and
                    // Integrar stores the new id.
                    new IntegrarCliente(configuracao).Integrar(boleto.Cliente);
                    boleto.Cliente.Integrado = true;
                }

                // The hash must be set before Emitir, which rejects a boleto without one; one hash
                // is requested per boleto.
                boleto.Hash = new HashBoleto(configuracao).ObterHashBoleto(1);
                new EmitirBoletos(configuracao).Emitir(boleto);

                return boleto;
            }
            catch (Exception ex)
            {
                // Only the message is carried into RegraDeNegocioException; the original exception
                // is not attached.
                throw new RegraDeNegocioException(ex.Message);
            }

        }

        internal string CancelarBoleto(int IDBoleto)
        {
            try
            {
                return new Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.CancelarBoleto(configuracao).Cancelar(IDBoleto);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

        }

        internal List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros = null)
        {
            try
            {
                return new ConsultarBoleto(configuracao).Consultar(filtros);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
        internal List<ConsultarBoletoResponse> ConsultarBoleto(List<int> listStatusID, Dictionary<string, object> filtros = null)
        {
            try
            {
                return new ConsultarBoleto(configuracao).Consultar(listStatusID, filtros);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        internal Transferencia RealizarTransferencia(Transferencia transferencia, TipoDeTransferencia tipoTransferencia)
        {
            try
            {
                // Only the two listed transfer types do anything; any other value returns the
                // transferencia untouched.
                switch (tipoTransferencia)
                {
                    case TipoDeTransferencia.TransferenciaOutraTitularidade:
                        new RealizarTransferencia(configuracao).TransferirOutraTitularidade(transferencia);
                        break;
                    case TipoDeTransferencia.TransferenciaMesmaTitularidade:
                        new RealizarTransferencia(configuracao).TransferirMesmaTitularidade(transferencia);
                        break;
                }
                return transferencia;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

        }

        internal List<ConsultarTransferenciaResponse> ConsultarTransferencia(Dictionary<string, object> filtros = null)
        {
            try
            {
                return new ConsultarTransferencia(configuracao).Consultar(filtros);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

        }
        internal List<ConsultarTransacaoResponse> ConsultarTransacao(Dictionary<string, object> filtros = null)
        {
            try
            {
                return new ConsultarTransacao(configuracao).Consultar(filtros);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

        }
    }

}
