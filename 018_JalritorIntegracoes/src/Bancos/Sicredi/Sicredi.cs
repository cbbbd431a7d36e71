/*
 * Routes boleto emission, cancellation and queries by configuracao.VersaoAPISicredi: APIEcomm only
 * for that exact value, APICobranca for every other. Each call builds a new implementation around
 * the shared Configuracao, so no state carries between calls. Building the APIEcomm implementation
 * also forces TLS 1.2 process-wide.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicredi
{
    internal class Sicredi
    {
        public Configuracao configuracao { get; private set; }

        public Sicredi(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            if (configuracao.VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                return new APIEcomm.Boleto(configuracao).Gerar(boleto);
            else
                return new APICobranca.Boleto(configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            if (configuracao.VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                return new APIEcomm.Boleto(configuracao).Cancelar(boletoCancelamento);
            else
                return new APICobranca.Boleto(configuracao).Cancelar(boletoCancelamento);
        }

        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            if (configuracao.VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                return new APIEcomm.Boleto(configuracao).Consultar(filtros);
            else
                return new APICobranca.Boleto(configuracao).Consultar(filtros);
        }
    }
}
