// The pre-sale lookup MensagemPreVenda's Enviar and RetornaParametrosEnvioMensagem call.
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemPreVenda
  {
    /// <summary>
    /// The pre-sale (its number is its code) with its company, customer, seller and operation's
    /// "sends message" flag. The value given by the caller (the document's value as it is being
    /// saved) is the total, else the stored sale total. Null when no pre-sale has the code.
    /// </summary>
    private Entidades.PreVenda BuscarPreVenda(int cod, decimal valorDocumento)
    {
      var preVenda = (from pv in _db.TAB_PreVenda
                      where pv.Cod == cod
                      select new
                      {
                        pv.Cod,
                        CodEmpresas = pv.CodEmpresas ?? 0,
                        CodClientes = pv.CodClientes ?? 0,
                        NaturezaEnviaSMS = _db.TAB_NaturezaOperacao.Where(nat => nat.Cod == pv.CodNaturezaOperacao).Select(nat => (bool?)nat.EnviarSMS).FirstOrDefault(),
                        Empresa = _db.TAB_Empresas.Where(emp => emp.Cod == pv.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault(),
                        pv.NumeroOrigem,
                        Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == pv.CodClientes).Select(cli => cli.Descricao).FirstOrDefault(),
                        NomeFantasiaCliente = _db.TAB_Clientes.Where(cli => cli.Cod == pv.CodClientes).Select(cli => cli.NomeFantasia).FirstOrDefault(),
                        pv.DescricaoConsumidorFinal,
                        pv.Data,
                        Vendedor = _db.TAB_Funcionarios.Where(fn => fn.Cod == pv.CodFuncionarios).Select(fn => fn.Descricao).FirstOrDefault(),
                        pv.TotalVenda
                      }).FirstOrDefault();

      if (preVenda == null) return null;

      return new Entidades.PreVenda
      {
        Cod = preVenda.Cod,
        CodEmpresas = preVenda.CodEmpresas,
        CodClientes = preVenda.CodClientes,
        NaturezaEnviaSMS = preVenda.NaturezaEnviaSMS,
        Empresa = preVenda.Empresa,
        Numero = preVenda.Cod,
        NumeroOrigem = preVenda.NumeroOrigem,
        Cliente = preVenda.Cliente,
        ConsumidorFinal = preVenda.DescricaoConsumidorFinal,
        NomeFantasiaCliente = preVenda.NomeFantasiaCliente,
        Data = preVenda.Data ?? DateTime.MinValue,
        Vendedor = preVenda.Vendedor,
        ValorTotal = valorDocumento > 0 ? valorDocumento : preVenda.TotalVenda ?? 0
      };
    }
  }
}
