// The invoice lookup MensagemNota's Enviar calls.
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemNota
  {
    /// <summary>
    /// The invoice with its company, customer and operation (its name and its "sends message" and
    /// "issues invoice" flags); the total is the invoice's accounting value and the quantity the
    /// sum of its items' net quantities (null without items). Null when no invoice has the code.
    /// </summary>
    private Entidades.Nota BuscarNota(int cod)
    {
      var nota = (from nt in _db.TAB_Notas
                  where nt.Cod == cod
                  select new
                  {
                    nt.Cod,
                    nt.CodEmpresas,
                    nt.CodClientes,
                    nt.NumeroNota,
                    nt.DataEmissao,
                    nt.ValorContabil,
                    nt.PlacaTransportador,
                    nt.NFeID,
                    Empresa = _db.TAB_Empresas.Where(emp => emp.Cod == nt.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault(),
                    Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == nt.CodClientes).Select(cli => cli.Descricao).FirstOrDefault(),
                    Natureza = _db.TAB_NaturezaOperacao.Where(nat => nat.Cod == nt.CodNaturezaOperacao).Select(nat => new { nat.Descricao, nat.EnviarSMS, nat.EmiteNota }).FirstOrDefault(),
                    Quantidade = _db.TAB_NotasItens.Where(it => it.CodNotas == nt.Cod).Sum(it => (decimal?)it.QuantidadeLiquida)
                  }).FirstOrDefault();

      if (nota == null) return null;

      return new Entidades.Nota
      {
        Cod = nota.Cod,
        CodEmpresas = nota.CodEmpresas,
        CodClientes = nota.CodClientes,
        NaturezaEnviaSMS = nota.Natureza?.EnviarSMS,
        NaturezaEmiteNota = nota.Natureza?.EmiteNota ?? false,
        Numero = nota.NumeroNota,
        Empresa = nota.Empresa,
        Cliente = nota.Cliente,
        Natureza = nota.Natureza?.Descricao,
        Emissao = nota.DataEmissao,
        QuantidadeTotalItens = nota.Quantidade,
        ValorTotal = nota.ValorContabil ?? 0,
        Placa = nota.PlacaTransportador,
        ChaveNFe = nota.NFeID
      };
    }
  }
}
