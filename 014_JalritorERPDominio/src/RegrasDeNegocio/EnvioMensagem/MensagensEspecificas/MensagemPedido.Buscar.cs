// The order lookup MensagemPedido's Enviar and RetornaParametrosEnvioMensagem call.
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemPedido
  {
    /// <summary>
    /// The order with its company, customer, seller and operation's "sends message" flag. The
    /// value given by the caller (the document's value as it is being saved) is the order's total,
    /// else the stored net value. Null when no order has the code.
    /// </summary>
    private Entidades.Pedido BuscarPedido(int cod, decimal valorDocumento)
    {
      var pedido = (from ped in _db.TAB_Pedidos
                    where ped.Cod == cod
                    select new
                    {
                      ped.Cod,
                      CodEmpresas = ped.CodEmpresas ?? 0,
                      CodClientes = ped.CodClientes ?? 0,
                      NaturezaEnviaSMS = _db.TAB_NaturezaOperacao.Where(nat => nat.Cod == ped.CodNaturezaOperacao).Select(nat => (bool?)nat.EnviarSMS).FirstOrDefault(),
                      Empresa = _db.TAB_Empresas.Where(emp => emp.Cod == ped.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault(),
                      ped.Numero,
                      ped.NumeroOrigem,
                      Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == ped.CodClientes).Select(cli => cli.Descricao).FirstOrDefault(),
                      NomeFantasiaCliente = _db.TAB_Clientes.Where(cli => cli.Cod == ped.CodClientes).Select(cli => cli.NomeFantasia).FirstOrDefault(),
                      ped.DescricaoConsumidorFinal,
                      ped.Data,
                      ped.DataEntrega,
                      Vendedor = _db.TAB_Funcionarios.Where(fn => fn.Cod == ped.CodFuncionarios).Select(fn => fn.Descricao).FirstOrDefault(),
                      ped.ValorLiquido
                    }).FirstOrDefault();

      if (pedido == null) return null;

      return new Entidades.Pedido
      {
        Cod = pedido.Cod,
        CodEmpresas = pedido.CodEmpresas,
        CodClientes = pedido.CodClientes,
        NaturezaEnviaSMS = pedido.NaturezaEnviaSMS,
        Empresa = pedido.Empresa,
        Numero = Convert.ToInt32(pedido.Numero ?? 0),
        NumeroOrigem = pedido.NumeroOrigem,
        Cliente = pedido.Cliente,
        ConsumidorFinal = pedido.DescricaoConsumidorFinal,
        NomeFantasiaCliente = pedido.NomeFantasiaCliente,
        Data = pedido.Data ?? DateTime.MinValue,
        DataEntrega = pedido.DataEntrega,
        Vendedor = pedido.Vendedor,
        ValorTotal = valorDocumento > 0 ? valorDocumento : pedido.ValorLiquido ?? 0
      };
    }
  }
}
