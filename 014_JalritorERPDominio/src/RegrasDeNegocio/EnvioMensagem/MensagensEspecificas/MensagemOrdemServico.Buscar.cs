// The service-order lookup MensagemOrdemServico's Enviar calls.
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemOrdemServico
  {
    /// <summary>
    /// The service order (its number is its code) with its company, customer, employee, vehicle
    /// (description and plate) and object. The value given by the caller (the document's value as
    /// it is being saved) is the total, else the sum of its products. Null when no order has the
    /// code.
    /// </summary>
    private Entidades.OrdemServico BuscarOrdemServico(int cod, decimal valorDocumento)
    {
      var os = (from ord in _db.TAB_OrdensServicosNew
                where ord.Cod == cod
                select new
                {
                  ord.Cod,
                  CodEmpresas = ord.CodEmpresas ?? 0,
                  CodClientes = ord.CodClientes ?? 0,
                  ord.NumeroControle,
                  ord.DataAbertura,
                  ord.DataPrevisao,
                  Empresa = _db.TAB_Empresas.Where(emp => emp.Cod == ord.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault(),
                  Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == ord.CodClientes).Select(cli => cli.Descricao).FirstOrDefault(),
                  Vendedor = _db.TAB_Funcionarios.Where(fn => fn.Cod == ord.CodFuncionarios).Select(fn => fn.Descricao).FirstOrDefault(),
                  Veiculo = _db.TAB_ClientesVeiculos.Where(vei => vei.Cod == ord.CodClientesVeiculos).Select(vei => vei.DescricaoVeiculos + " - " + vei.Placa).FirstOrDefault(),
                  Objeto = _db.TAB_Objetos.Where(obj => obj.Cod == ord.CodObjetos).Select(obj => obj.Descricao).FirstOrDefault(),
                  ValorProdutos = _db.TAB_OrdensServicosNewProdutos.Where(prod => prod.CodOrdensServicosNew == ord.Cod).Sum(prod => prod.ValorTotal)
                }).FirstOrDefault();

      if (os == null) return null;

      return new Entidades.OrdemServico
      {
        Cod = os.Cod,
        CodEmpresas = os.CodEmpresas,
        CodClientes = os.CodClientes,
        Empresa = os.Empresa,
        Numero = os.Cod.ToString(),
        NumeroControle = os.NumeroControle,
        Cliente = os.Cliente,
        DataAbertura = os.DataAbertura,
        DataPrevisao = os.DataPrevisao,
        Vendedor = os.Vendedor,
        ValorTotal = valorDocumento > 0 ? valorDocumento : os.ValorProdutos,
        Veiculo = os.Veiculo,
        Objeto = os.Objeto
      };
    }
  }
}
