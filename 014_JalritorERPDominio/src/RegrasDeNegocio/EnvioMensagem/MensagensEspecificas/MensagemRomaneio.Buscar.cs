// The weighing ticket lookup MensagemRomaneio's Enviar calls.
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemRomaneio
  {
    /// <summary>
    /// The ticket with its company, customer, product and operation's "sends message" flag. The
    /// entry is the ticket's creation and the exit its closing; one not yet set stays
    /// DateTime.MinValue, as the message expects. The plates after the first are the additional
    /// ones. Null when no ticket has the code.
    /// </summary>
    private Entidades.Romaneio BuscarRomaneio(int cod)
    {
      var romaneio = (from rom in _db.TAB_Romaneios
                      where rom.Cod == cod
                      select new
                      {
                        rom,
                        NaturezaEnviaSMS = _db.TAB_NaturezaOperacao.Where(nat => nat.Cod == rom.CodNaturezaOperacao).Select(nat => (bool?)nat.EnviarSMS).FirstOrDefault(),
                        Empresa = _db.TAB_Empresas.Where(emp => emp.Cod == rom.CodEmpresas).Select(emp => emp.Descricao).FirstOrDefault(),
                        Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == rom.CodClientes).Select(cli => cli.Descricao).FirstOrDefault(),
                        Produto = _db.TAB_Produtos.Where(prod => prod.Cod == rom.CodProdutos).Select(prod => prod.Descricao).FirstOrDefault()
                      }).FirstOrDefault();

      if (romaneio == null) return null;

      var r = romaneio.rom;
      return new Entidades.Romaneio
      {
        Cod = r.Cod,
        CodEmpresas = r.CodEmpresas,
        CodClientes = r.CodClientes,
        NaturezaEnviaSMS = romaneio.NaturezaEnviaSMS,
        Tipo = r.Tipo,
        Empresa = romaneio.Empresa,
        Cliente = romaneio.Cliente,
        Produto = romaneio.Produto,
        Numero = r.Numero,
        Safra = r.Safra,
        DataEntrada = r.DataCriacao ?? DateTime.MinValue,
        DataSaida = r.DataHoraFechamento ?? DateTime.MinValue,
        Placa = r.Placa,
        PlacaAdicional1 = r.Placa2,
        PlacaAdicional2 = r.Placa3,
        PlacaAdicional3 = r.Placa4,
        NFP = r.NFP,
        PercentualUmidade = r.PercentualUmidade ?? 0,
        PercentualImpureza = r.PercentualImpureza ?? 0,
        PesoUmidade = r.PesoUmidade ?? 0,
        PesoImpureza = r.PesoImpureza ?? 0,
        PesoVazio = r.PesoVazio ?? 0,
        PesoCheio = r.PesoCheio ?? 0,
        PesoBruto = r.PesoBruto ?? 0,
        PesoLiquido = r.PesoLiquido ?? 0
      };
    }
  }
}
