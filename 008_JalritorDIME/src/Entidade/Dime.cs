/*
 * Aggregates everything for one declaration: the accountant and company records, one list per kind
 * of line record, and the output file location. The constructor creates every list empty, so
 * callers can Add straight away. Contador, Contribuinte and NomeArquivo stay null until assigned.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.DIME.Entidade
{
	public class Dime
	{
		#region Construtor
		/// <summary>
		/// Lists start empty rather than null so code can iterate or append without checks;
		/// assigning null through a list setter would bring the null case back.
		/// </summary>
		public Dime()
		{
			listValoresEntrada = new List<ValoresFiscaisEntrada>();
			listValoresSaida = new List<ValoresFiscaisSaida>();

			listResumoValores = new List<ResumoValoresFiscais>();
			listResumoApuracaoCreditos = new List<ResumoApuracaoCreditos>();
			listResumoApuracaoDebitos = new List<ResumoApuracaoDebitos>();
			listCalculoImposto = new List<CalculoImposto>();
			listCreditosAutorizacoesEspeciais = new List<CreditosAutorizacoesEspeciais>();

			listEntradasUnidadeFederacao = new List<EntradasUnidadeFederacao>();
			listSaidasUnidadeFederacao = new List<SaidasUnidadeFederacao>();
			listResumoInventarioReceitaBruta = new List<ResumoInventarioReceitaBruta>();

			listAtivo = new List<Ativo>();
			listPassivo = new List<Passivo>();
			listDemonstracaoResultado = new List<DemonstracaoResultado>();
			listDetalhamentoDespesas = new List<DetalhamentoDespesas>();
		}
		#endregion
		#region Properties
		public DadosContabilista Contador { get; set; }

		public DadosEmpresa Contribuinte { get; set; }

		public List<ValoresFiscaisEntrada> listValoresEntrada { get; set; }
		public List<ValoresFiscaisSaida> listValoresSaida { get; set; }

		public List<ResumoValoresFiscais> listResumoValores { get; set; }
		public List<ResumoApuracaoCreditos> listResumoApuracaoCreditos { get; set; }
		public List<ResumoApuracaoDebitos> listResumoApuracaoDebitos { get; set; }
		public List<CalculoImposto> listCalculoImposto { get; set; }
		public List<CreditosAutorizacoesEspeciais> listCreditosAutorizacoesEspeciais { get; set; }

		public List<EntradasUnidadeFederacao> listEntradasUnidadeFederacao { get; set; }
		public List<SaidasUnidadeFederacao> listSaidasUnidadeFederacao { get; set; }
		public List<ResumoInventarioReceitaBruta> listResumoInventarioReceitaBruta { get; set; }

		public List<Ativo> listAtivo { get; set; }
		public List<Passivo> listPassivo { get; set; }
		public List<DemonstracaoResultado> listDemonstracaoResultado { get; set; }
		public List<DetalhamentoDespesas> listDetalhamentoDespesas { get; set; }

		/// <summary>
		/// Holds an ArquivoDIME pair of folder path and file name rather than a plain string.
		/// </summary>
		public ArquivoDIME NomeArquivo { get; set; }
		#endregion
	}

	/// <summary>
	/// Plain holder for a file location: Path and Nome are kept separately, and nothing here
	/// combines or checks them.
	/// </summary>
	public class ArquivoDIME
	{
		#region Properties
		public String Path { get; set; }
		public String Nome { get; set; }
		#endregion
	}
}
