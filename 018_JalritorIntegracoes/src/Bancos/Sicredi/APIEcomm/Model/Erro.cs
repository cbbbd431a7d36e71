/*
 * Error item with three string fields: codigo, mensagem and parametro.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.APIEcomm.Model
{
	class Erro
	{
		public string codigo { get; set; }
		public string mensagem { get; set; }
		public string parametro { get; set; }
	}
}
