// Columns of TAB_AurynPendencias that the Auryn integration writes when an order is held as pending
// (order number, date and time, salesperson, price table, platform user, the customer's data and the
// log of what kept it from becoming a service order) and reads back to build the service order; the
// map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynPendencias
	{
		public int NumeroPedido { get; set; }
		public DateTime Data { get; set; }
		public string Hora { get; set; }
		public int CodFuncionario { get; set; }
		public string TabelaDePreco { get; set; }
		public int? IdUsuario { get; set; }
		public bool ClienteAurynParceiro { get; set; }
		public int CodAurynCliente { get; set; }
		public string NomeCliente { get; set; }
		public string CPFCNPJCliente { get; set; }
		public string CepCliente { get; set; }
		public string EnderecoCliente { get; set; }
		public string EnderecoComplementoCliente { get; set; }
		public string EnderecoNumeroCliente { get; set; }
		public string BairroCliente { get; set; }
		public string CidadeCliente { get; set; }
		public string UFCliente { get; set; }
		public string TelefoneCliente { get; set; }
		public string EmailCliente { get; set; }
		public string ObservacaoCliente { get; set; }
		public decimal ValorTotal { get; set; }
		public string LogSincronizacao { get; set; }
	}
}
