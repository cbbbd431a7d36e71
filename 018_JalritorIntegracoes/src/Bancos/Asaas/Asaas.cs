/*
 * Hands each slip call to a new Boleto.Boleto worker built over the configuration kept here. No
 * worker or per-call state outlives a call, so calls can run in any order.
 */
using System.Collections.Generic;
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.Integracoes.Bancos.Asaas
{
    /// <summary>
    /// Entry point for Asaas: each call creates a new Boleto worker over the shared configuration.
    /// </summary>
    internal class Asaas
    {
        /// <summary>
        /// Only this class can set it, so every worker it builds sees the configuration given to
        /// the constructor.
        /// </summary>
        public Configuracao configuracao { get; private set; }

        public Asaas(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto.Boleto(configuracao).Gerar(boleto);
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            return new Boleto.Boleto(configuracao).Cancelar(boletoCancelamento);
        }

        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            return new Boleto.Boleto(configuracao).Consultar(filtros);
        }
    }
}
