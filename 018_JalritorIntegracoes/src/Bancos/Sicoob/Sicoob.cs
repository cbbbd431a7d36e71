/*
 * Entry point for boleto operations. Each method creates a new Boleto worker around the shared
 * Configuracao and forwards the call, so nothing but that configuration persists between calls.
 * Exceptions and return values pass through unchanged, and ConsultarBoleto returns the
 * entity-level ConsultarBoletoResponse list.
 */
using Jalritor.Integracoes;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicoob;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicoob
{
	internal class Sicoob
	{
		public Configuracao configuracao { get; private set; }
		public Sicoob(Configuracao configuracao)
		{
			this.configuracao = configuracao;
		}
		/// <summary>
		/// Registrar Boleto.
		/// </summary>
		/// <param name="boleto"></param>
		/// <returns></returns>
		public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
		{
			return new Boleto(configuracao).Gerar(boleto);
		}

		/// <summary>
		/// Cancelar Boleto.
		/// </summary>
		/// <param name="boletoCancelamento"></param>
		/// <returns></returns>
		public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
		{
			return new Boleto(configuracao).Cancelar(boletoCancelamento);
		}

		/// <summary>
		/// ConsultarBoleto.
		/// </summary>
		/// <returns></returns>
		public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
		{
			return new Boleto(configuracao).Consultar(filtros);
		}
	}
}
