/*
 * Common base for the record types that fill message templates. It carries the record key, the
 * company and client codes, a nullable SMS flag and a file name.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Concurrent;
using System.Runtime.CompilerServices;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public abstract class EntidadeMensagemEspecifica
  {
    public int Cod { get; set; }
    public int CodEmpresas { get; set; }
    public int CodClientes { get; set; }
    public bool? NaturezaEnviaSMS { get; set; }

    public string NomeArquivo { get; set; }
  }
}
