// The visit lookup MensagemVisita's Enviar calls.
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemVisita
  {
    /// <summary>
    /// The customer visit with its customer (the registered one, else the name typed on the
    /// visit) and the employee who makes it. Null when no visit has the code.
    /// </summary>
    private Entidades.Visita BuscarVisita(int cod)
    {
      return (from vis in _db.TAB_ClientesVisitas
              where vis.Cod == cod
              select new Entidades.Visita
              {
                Cod = vis.Cod,
                CodClientes = vis.CodClientes ?? 0,
                Cliente = _db.TAB_Clientes.Where(cli => cli.Cod == vis.CodClientes).Select(cli => cli.Descricao).FirstOrDefault() ?? vis.DescricaoCliente,
                DataAgendamento = vis.DataAgendamento,
                DataVisita = vis.DataVisita,
                Funcionario = _db.TAB_Funcionarios.Where(fn => fn.Cod == vis.CodFuncionarios).Select(fn => fn.Descricao).FirstOrDefault(),
                Objetivo = vis.Objetivo
              }).FirstOrDefault();
    }
  }
}
