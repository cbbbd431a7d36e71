/*
 * Entry point for Itaú boleto operations. Each call builds a new Boleto from the stored
 * configuration and forwards to it, so no state carries between calls.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Itau
{
    class Itau
    {
        public Configuracao configuracao { get; private set; }


        public Itau(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto(configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            return new Boleto(configuracao).Cancelar(boletoCancelamento);
        }
        /// <summary>
        /// Always ends in the exception thrown by Boleto.Consultar.
        /// </summary>
        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {

            return new Boleto(configuracao).Consultar(filtros);
        }

    }
}
