/*
 * Sends an order message or returns its sending parameters. Both public methods load the order
 * through BuscarPedido using dados.Cod and dados.ValorDocumento, marked
 * TipoConteudoMensagem.Pedido. Enviar forwards the order to the shared send overload.
 * RetornaParametrosEnvioMensagem instead returns the parameters and provider configuration paired
 * in one object.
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
  public partial class MensagemPedido : MensagemEspecifica
  {
    private readonly DataBaseEntities _db;

    /// <summary>
    /// _db falls back to a new DataBaseEntities when db is null, while the base constructor
    /// receives db unchanged.
    /// </summary>
    public MensagemPedido(DataBaseEntities db) : base(db) => _db = db ?? new DataBaseEntities();

    public void Enviar(MV_MensagemEspecifica dados) => Enviar(BuscarPedido(dados.Cod, dados.ValorDocumento), TipoConteudoMensagem.Pedido, dados);

    public MV_ParametrosEnvioMensagemEspecifica RetornaParametrosEnvioMensagem(MV_MensagemEspecifica dados) => RetornaParametrosEnvioMensagem(BuscarPedido(dados.Cod, dados.ValorDocumento), TipoConteudoMensagem.Pedido, dados);

  }
}
