/*
 * Sends the visit message. Enviar loads the visit by dados.Cod through BuscarVisita and marks it
 * TipoConteudoMensagem.Visitas. Among the senders in this document, it is the only one that passes
 * a fourth argument, true, to Enviar.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using System.Collections.Concurrent;
using System.Linq.Expressions;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemVisita : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;

    public MensagemVisita(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();

    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarVisita(dados.Cod), TipoConteudoMensagem.Visitas, dados, true);
  }
}
