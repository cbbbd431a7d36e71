/*
 * Sends the invoice message. Enviar loads the invoice by dados.Cod through BuscarNota and hands
 * it, marked TipoConteudoMensagem.Nota, to the three-argument Enviar together with the request
 * data.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.Mensagens;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemNota : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;

    /// <summary>
    /// The base constructor receives db as given, even when it is null, while _db falls back to a
    /// new DataBaseEntities.
    /// </summary>
    public MensagemNota(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();

    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarNota(dados.Cod), TipoConteudoMensagem.Nota, dados);

  }
}
