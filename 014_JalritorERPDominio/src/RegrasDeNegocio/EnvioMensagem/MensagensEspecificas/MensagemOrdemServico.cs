/*
 * Sends the service-order message. Enviar looks up the order by dados.Cod together with
 * dados.ValorDocumento through BuscarOrdemServico, then passes it, marked
 * TipoConteudoMensagem.OrdemServico, to the three-argument Enviar.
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
  public partial class MensagemOrdemServico : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;

    /// <summary>
    /// When db is null, only _db gets a new context; base(db) still receives null.
    /// </summary>
    public MensagemOrdemServico(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();

    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarOrdemServico(dados.Cod, dados.ValorDocumento), TipoConteudoMensagem.OrdemServico, dados);

  }
}
