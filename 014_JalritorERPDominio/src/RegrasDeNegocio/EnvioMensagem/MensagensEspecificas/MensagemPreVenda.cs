/*
 * Sends a pre-sale message or returns its sending parameters. Both public methods load the
 * pre-sale through BuscarPreVenda using dados.Cod and dados.ValorDocumento, marked
 * TipoConteudoMensagem.PreVenda. One forwards it to the shared Enviar, and the other returns the
 * parameters paired with the provider configuration.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades.MVs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Nota.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using System.Collections.Concurrent;
using System.Linq.Expressions;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas
{
  public partial class MensagemPreVenda : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;

    /// <summary>
    /// _db falls back to a new DataBaseEntities when db is null, while the base constructor
    /// receives db unchanged.
    /// </summary>
    public MensagemPreVenda(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();

    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarPreVenda(dados.Cod, dados.ValorDocumento), TipoConteudoMensagem.PreVenda, dados);

    public MV_ParametrosEnvioMensagemEspecifica RetornaParametrosEnvioMensagem(MV_MensagemEspecifica dados) => RetornaParametrosEnvioMensagem(BuscarPreVenda(dados.Cod, dados.ValorDocumento), TipoConteudoMensagem.PreVenda, dados);
  }
}
