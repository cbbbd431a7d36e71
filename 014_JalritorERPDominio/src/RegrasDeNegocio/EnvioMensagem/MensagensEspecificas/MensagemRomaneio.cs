/*
 * Sends the Romaneio message. Enviar loads the record through BuscarRomaneio using only dados.Cod,
 * with no document value, and passes it, marked TipoConteudoMensagem.Romaneio, to the
 * three-argument Enviar.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.Mensagens;
using System.Collections.Concurrent;
using System.Linq.Expressions;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemRomaneio : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;
    /// <summary>
    /// The base constructor receives db as given, even when it is null, while _db falls back to a
    /// new context.
    /// </summary>
    public MensagemRomaneio(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();
    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarRomaneio(dados.Cod), TipoConteudoMensagem.Romaneio, dados);
  }
}
