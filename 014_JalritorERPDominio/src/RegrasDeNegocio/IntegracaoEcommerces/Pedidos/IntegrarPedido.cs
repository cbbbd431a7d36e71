/*
 * Synchronizes orders between the ERP and one configured e-commerce platform, writing the
 * platform's results back onto the matching ERP document. The constructor loads the e-commerce
 * record once, and its IntegraCom setting decides whether each write, cancellation and lookup
 * targets TAB_Pedidos or TAB_PreVenda. Sending shipping data pushes each order to the platform,
 * then runs the write-back. Updating fetches the platform's current order and either cancels the
 * ERP document, or pushes or pulls status and payments before the write-back. The write-back
 * stores the tracking flag, mapped status, payments and interaction entries with one SaveChanges,
 * then may call the ERP's own HTTP API to advance the status automatically.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos
{
    using Integracoes = Jalritor.Integracoes;
    using Pedido = Jalritor.Integracoes.ECommerces.Entidades.Pedido;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Web;
    using AtualizacaoDataBase.Enumerados;
    using Evvavex.Serialization.Json;
    using Evvavex.Util;
    using Jalritor.Integracoes.ECommerces.Entidades;
    using Entidades;
    using Repositorio;
    using Repositorio.ModelERP;
    using Util;
    using Util.API;
    using Util.API.Entidades;
    using Util.UI.Mensagens;
    using Util.UI.Mensagens.Exception;

    public class IntegrarPedido
    {
        /// <summary>
        /// Shared context for every read and write here; interaction rows added with
        /// persisteEntidade false stay pending until the next SaveChanges on this same context.
        /// </summary>
        private DataBaseEntities _db;
        private ECommerceConfiguracao _eCommerceConfiguracao;

        /// <summary>
        /// Loaded once in the constructor; its Cod, IntegraCom, IntegrarDadosEnvio,
        /// HabilitarAtualizacaoDocumentos and CodTokenAPI drive every later branch.
        /// </summary>
        private TAB_ECommerce _ecommerce;


        public IntegrarPedido(ECommerceConfiguracao eCommerceConfiguracao, DataBaseEntities db = null)
        {
            // Without a caller-supplied context a new one is created, so all work in this instance
            // shares one unit of work.
            _db = db ?? new DataBaseEntities();

            _eCommerceConfiguracao = eCommerceConfiguracao;
            // The record is looked up by the configuration's Cod, not by the codECommerce
            // arguments the public methods receive later.
            this._ecommerce = new Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.PesquisarECommerce(db).Pesquisar(eCommerceConfiguracao.Cod);
        }

        public void IntegrarDadosEnvio(int codECommerce, List<Pedido> pedidos)
        {
            // Both limits are checked before any order is sent, so an empty list or a list of 26
            // sends nothing. Orders are then sent one at a time; an exception stops the loop, and
            // orders already sent and saved stay that way.
            if (pedidos.Count() > 25) throw new RegraDeNegocioException("Podem ser selecionados no máximo 25 pedidos.");
            if (pedidos.Count() == 0) throw new RegraDeNegocioException("Nenhum pedido selecionado.");

            foreach (var pedido in pedidos)
            {
                IntegrarDadosEnvio(codECommerce, pedido);
            }
        }

        public void IntegrarDadosEnvio(int codECommerce, Pedido pedido)
        {
            // Returns silently only when the e-commerce module plan is inactive and the record's
            // IntegrarDadosEnvio flag is also off; either one being on lets the send go ahead.
            if (!_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Ecommerce) && !this._ecommerce.IntegrarDadosEnvio) return;
            // The code is only checked for zero; the platform client below is built from
            // _eCommerceConfiguracao, not from this argument.
            if (codECommerce == 0) throw new RegraDeNegocioException("E-Commerce não informado.", new AttributeValidation("CodECommerce", TypeNotificator.Warning));

            var eCommerce = new Integracoes.ECommerces.ECommerces(_eCommerceConfiguracao);
            eCommerce.IntegrarPedido(pedido);

            // Runs after the platform call, so a failure during the send leaves the ERP document
            // untouched.
            GravaRetornosPedidoIntegrado(pedido);
        }

        public void AtualizarPedido(int codEcommerce, Pedido pedido, bool atualizarStatus, bool atualizarFormasPagamento)
        {
            if (codEcommerce == 0) throw new RegraDeNegocioException("Selecione o e-commerce que deseja integrar.", new AttributeValidation("CodECommerce", TypeNotificator.Warning));

            var eCommerce = new Jalritor.Integracoes.ECommerces.ECommerces(_eCommerceConfiguracao);

            // Fetches the platform's current copy of the order by its Id and buyer CPF/CNPJ; its
            // status and payments are the source for the branches below.
            var pedidoAtual = eCommerce.RetornaPedido(new PedidoFiltros { CodigoPedido = pedido.Id }, pedido.CompradorCPFCNPJ);

            if (atualizarStatus)
            {
                if (pedidoAtual.StatusId.HasValue)
                {
                    // Cancellation wins over everything else: if the platform status is registered
                    // as a cancellation status for this e-commerce, the ERP document is cancelled
                    // and the method returns without touching payments or running the write-back.
                    var descricaoStatusCancelado = RetornaDescricaoStatusCanceladoEcommerce(pedidoAtual.StatusId.Value);
                    if (!string.IsNullOrWhiteSpace(descricaoStatusCancelado))
                    {
                        CancelarPedidoPreVenda(pedido.CodPedidoPreVendaERP, descricaoStatusCancelado);
                        return;
                    }
                }

                // If the ERP document's status maps to a platform status, that status is pushed to
                // the platform. Otherwise the platform's status is adopted, and the write-back
                // then maps it back to an ERP status.
                var data = RetornaStatusAtualizacaoPedidoPreVendaEcommerce(pedido.CodPedidoPreVendaERP);
                if (data.HasValue)
                {
                    pedido.StatusId = data;
                    eCommerce.IntegrarPedido(pedido);
                }
                else
                {
                    pedido.StatusId = pedidoAtual.StatusId;
                }
            }

            // Platform payments are copied only when the ERP document has no payment rows yet, so
            // payments already on the document are never replaced here.
            if (atualizarFormasPagamento && !DocumentoTemPagamentos(pedido.CodPedidoPreVendaERP, this._ecommerce.IntegraCom))
            {
                pedido.Pagamentos = pedidoAtual.Pagamentos;
                pedido.QuantidadeParcelas = pedidoAtual.QuantidadeParcelas;
            }

            // Runs in every case except the cancellation return above.
            GravaRetornosPedidoIntegrado(pedido);
        }

        private void GravaRetornosPedidoIntegrado(Pedido pedido)
        {
            // Any IntegraCom value other than Pedido is treated as a pre-venda.
            if (this._ecommerce.IntegraCom == IntegraCom.Pedido) GravaPedido(pedido);
            else GravaPreVenda(pedido);
        }

        /// <summary>
        /// Writes platform results onto a TAB_Pedidos row. If no row has that code, it tries the
        /// pre-venda table once; passing false there stops the two methods from calling each other
        /// again.
        /// </summary>
        private void GravaPedido(Pedido pedido, bool tentarOutroDocumento = true)
        {
            try
            {
                var tabPedidos = _db.TAB_Pedidos.Find(pedido.CodPedidoPreVendaERP);

                if (tabPedidos == null)
                {
                    if (tentarOutroDocumento)
                        GravaPreVenda(pedido, false);
                    return;
                }

                // The tracking flag is set only when a tracking code is present and either the
                // module plan is active or IntegrarDadosEnvio is on.
                if (!string.IsNullOrWhiteSpace(pedido.CodigoRastreio) && (_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Ecommerce) || this._ecommerce.IntegrarDadosEnvio))
                {
                    tabPedidos.CodigoRastreioIntegradoEcommerce = true;
                    _db.Entry(tabPedidos).Property(x => x.CodigoRastreioIntegradoEcommerce).IsModified = true;
                }

                MV_Status mvStatus = null;
                // Status and payment updates happen only with HabilitarAtualizacaoDocumentos on;
                // the tracking flag and DataUltimaIntegracao are saved regardless.
                if (this._ecommerce.HabilitarAtualizacaoDocumentos)
                {
                    if (pedido.StatusId.HasValue)
                    {
                        // An unmapped platform status leaves the document status unchanged and
                        // mvStatus null, which also blocks the automatic advance after the save.
                        mvStatus = RetornaStatusAtualizacaoPedidoPreVendaERP(pedido.StatusId.Value);
                        if (mvStatus != null)
                        {
                            tabPedidos.Status = mvStatus.CodStatus;
                            _db.Entry(tabPedidos).Property(x => x.Status).IsModified = true;

                            // Added without saving; the SaveChanges below commits it together with
                            // the status change.
                            GravaInteracaoPedido(new TAB_PedidosInteracoes
                            {
                                CodPedidos = pedido.CodPedidoPreVendaERP,
                                CodUsuarios = _db.SessionUser.Cod,
                                Data = DateTime.Now,
                                Status = mvStatus.CodStatus,
                                Texto = $"Documento atualizado para o status: [{mvStatus.DescricaoStatus}], via Integração do E-commerce"
                            }, false);
                        }
                    }

                    // The payment rows written come from pedido.Pagamentos, whether the caller
                    // supplied them or AtualizarPedido copied them from the platform.
                    if (pedido.Pagamentos != null)
                    {
                        new RegrasDeNegocio.Pedido.PedidosECommerce.GravarPedidoECommerce(_db).GravarFormasPagamento(pedido, tabPedidos.Cod, this._ecommerce.Cod);

                        // Logs tabPedidos.Status, which may already hold the new mapped status set
                        // a few lines above.
                        GravaInteracaoPedido(new TAB_PedidosInteracoes
                        {
                            CodPedidos = pedido.CodPedidoPreVendaERP,
                            CodUsuarios = _db.SessionUser.Cod,
                            Data = DateTime.Now,
                            Status = tabPedidos.Status,
                            Texto = "Forma de pagamento atualizada, via Integração do E-commerce"
                        }, false);
                    }
                }

                tabPedidos.DataUltimaIntegracao = DateTime.Now;
                _db.Entry(tabPedidos).Property(x => x.DataUltimaIntegracao).IsModified = true;
                // A single save commits the tracking flag, status, payments, interactions and
                // integration date together.
                _db.SaveChanges();

                // The advance call is made only after the save, and only when updates are enabled,
                // the general config turns on automatic status passing, and a status was actually
                // mapped. If the call fails, the saved changes remain.
                if (this._ecommerce.HabilitarAtualizacaoDocumentos && _db.ConfGeral.UtilizaPassagemStatusAutomaticaPedidos && mvStatus != null)
                    PostAvancarStatus(pedido.CodPedidoPreVendaERP, false);
            }
            catch (RegraDeNegocioException ex)
            {
                // Business exceptions are rethrown with the same message and the original as inner
                // exception; other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// With persisteEntidade true the row is saved at once, as the cancellation refusal paths
        /// need, since they make no other save.
        /// </summary>
        private void GravaInteracaoPedido(TAB_PedidosInteracoes tabPedidosInteracoes, bool persisteEntidade)
        {
            _db.TAB_PedidosInteracoes.Add(tabPedidosInteracoes);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Mirrors GravaPedido for TAB_PreVenda and falls back to the pedido table once.
        /// Differences: status is stored as byte?, interactions go through GravarInteracao, and the
        /// automatic advance reads ConfPreVenda, where a null setting counts as off.
        /// </summary>
        private void GravaPreVenda(Pedido preVenda, bool tentarOutroDocumento = true)
        {
            try
            {
                var tabPreVenda = this._db.TAB_PreVenda.Find(preVenda.CodPedidoPreVendaERP);

                if (tabPreVenda == null)
                {
                    if (tentarOutroDocumento)
                        GravaPedido(preVenda, false);
                    return;
                }

                if (!string.IsNullOrWhiteSpace(preVenda.CodigoRastreio) && (_db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Ecommerce) || this._ecommerce.IntegrarDadosEnvio))
                {
                    tabPreVenda.CodigoRastreioIntegradoEcommerce = true;
                    this._db.Entry(tabPreVenda).Property(x => x.CodigoRastreioIntegradoEcommerce).IsModified = true;
                }

                MV_Status mvStatus = null;
                if (this._ecommerce.HabilitarAtualizacaoDocumentos)
                {
                    if (preVenda.StatusId.HasValue)
                    {
                        mvStatus = RetornaStatusAtualizacaoPedidoPreVendaERP(preVenda.StatusId.Value);
                        if (mvStatus != null)
                        {
                            tabPreVenda.Status = (byte?)mvStatus.CodStatus;
                            this._db.Entry(tabPreVenda).Property(x => x.Status).IsModified = true;

                            GravaInteracaoPreVenda(new RegrasDeNegocio.PreVenda.Interacoes.Entidades.MV_PreVendaInteracoes
                            {
                                CodPreVenda = preVenda.CodPedidoPreVendaERP,
                                CodUsuarios = _db.SessionUser.Cod,
                                Data = DateTime.Now,
                                Status = mvStatus.CodStatus,
                                Texto = $"Documento atualizado para o status: [{mvStatus.DescricaoStatus}], via Integração do E-commerce"
                            }, false);
                        }
                    }

                    if (preVenda.Pagamentos != null)
                    {
                        new RegrasDeNegocio.Pedido.PedidosECommerce.GravarPreVendaECommerce(_db).GravarFormasPagamento(preVenda, tabPreVenda.Cod, this._ecommerce.Cod);

                        GravaInteracaoPreVenda(new RegrasDeNegocio.PreVenda.Interacoes.Entidades.MV_PreVendaInteracoes
                        {
                            CodPreVenda = preVenda.CodPedidoPreVendaERP,
                            CodUsuarios = _db.SessionUser.Cod,
                            Data = DateTime.Now,
                            Status = (int?)tabPreVenda.Status,
                            Texto = "Forma de pagamento atualizada, via Integração do E-commerce"
                        }, false);
                    }
                }

                tabPreVenda.DataUltimaIntegracao = DateTime.Now;
                this._db.Entry(tabPreVenda).Property(x => x.DataUltimaIntegracao).IsModified = true;
                _db.SaveChanges();

                if (this._ecommerce.HabilitarAtualizacaoDocumentos && this._db.ConfPreVenda.UtilizaPassagemStatusAutomatica.GetValueOrDefault() && mvStatus != null)
                    PostAvancarStatus(preVenda.CodPedidoPreVendaERP, true);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        private void GravaInteracaoPreVenda(RegrasDeNegocio.PreVenda.Interacoes.Entidades.MV_PreVendaInteracoes preVendaInteracao, bool persisteEntidade)
        {
            // Uses this class's context, so a false persisteEntidade leaves the interaction to the
            // caller's later SaveChanges.
            new RegrasDeNegocio.PreVenda.Interacoes.GravarInteracao(this._db).Gravar(preVendaInteracao, persisteEntidade);
        }

        /// <summary>
        /// Routes on IntegraCom just as the write-back does, so the cancellation targets the same
        /// table that table-specific lookups use.
        /// </summary>
        private void CancelarPedidoPreVenda(int codPedidoPreVenda, string descricaoStatusCancelado)
        {
            if (this._ecommerce.IntegraCom == IntegraCom.Pedido) CancelarPedido(codPedidoPreVenda, descricaoStatusCancelado);
            else CancelarPreVenda(codPedidoPreVenda, descricaoStatusCancelado);
        }

        /// <summary>
        /// A pedido whose status is 2 is not cancelled; per the logged message it is a closed
        /// document. Only a refusal interaction is saved at once. A null status counts as 0 and
        /// takes the cancel branch.
        /// </summary>
        private void CancelarPedido(int codPedido, string descricaoStatusCancelado)
        {
            var pedido = _db.TAB_Pedidos.Find(codPedido);

            if (pedido.Status.GetValueOrDefault() == 2)
            {
                GravaInteracaoPedido(new TAB_PedidosInteracoes
                {
                    CodPedidos = codPedido,
                    CodUsuarios = _db.SessionUser.Cod,
                    Data = DateTime.Now,
                    Status = pedido.Status,
                    Texto = "Não foi possível realizar o cancelamento de documento fechado através de integração com E-commerce"
                }, true);
            }

            else
            {
                // An already cancelled pedido is left as is, so repeated updates add no duplicate
                // interaction.
                if (pedido.Situacao == "C")
                    return;

                var motivoCancelamento = $"Cancelado via Integração de E-commerce. status: [{descricaoStatusCancelado}]";

                pedido.Situacao = "C";
                pedido.MotivoCancelamento = motivoCancelamento;
                pedido.DataAlteracao = DateTime.Now;
                // Cancelling also detaches the pedido from its expedition.
                pedido.CodExpedicao = null;

                // Marks the whole entity as modified, so every column is written, not just the
                // ones set above.
                _db.Entry(pedido).State = System.Data.Entity.EntityState.Modified;

                GravaInteracaoPedido(new TAB_PedidosInteracoes
                {
                    CodPedidos = codPedido,
                    CodUsuarios = _db.SessionUser.Cod,
                    Data = DateTime.Now,
                    Texto = motivoCancelamento
                }, false);
                // Commits the cancellation together with its interaction row.
                _db.SaveChanges();
            }
        }

        private void CancelarPreVenda(int codPreVenda, string descricaoStatusCancelado)
        {
            var preVenda = this._db.TAB_PreVenda.Find(codPreVenda);

            // A pre-venda whose status is 1 is not cancelled; per the logged message it is a
            // finalized document, and only the refusal interaction is saved.
            if (preVenda.Status.GetValueOrDefault() == 1)
            {
                GravaInteracaoPreVenda(new RegrasDeNegocio.PreVenda.Interacoes.Entidades.MV_PreVendaInteracoes
                {
                    CodPreVenda = codPreVenda,
                    CodUsuarios = _db.SessionUser.Cod,
                    Data = DateTime.Now,
                    Status = (int?)preVenda.Status,
                    Texto = "Não foi possível realizar o cancelamento do documento finalizado através da integração com E-commerce"
                }, true);
            }
            else
            {
                // Already cancelled pre-vendas are skipped, as with pedidos.
                if (preVenda.Situacao == "C")
                    return;

                var motivoCancelamento = $"Cancelado via Integração de E-commerce. status: [{descricaoStatusCancelado}]";

                preVenda.Situacao = "C";
                preVenda.MotivoCancelamento = motivoCancelamento;
                preVenda.DataUltimaAlteracao = DateTime.Now;
                preVenda.CodUsuariosUltimaAlteracao = _db.SessionUser.Cod;

                this._db.Entry(preVenda).State = System.Data.Entity.EntityState.Modified;

                GravaInteracaoPreVenda(new RegrasDeNegocio.PreVenda.Interacoes.Entidades.MV_PreVendaInteracoes
                {
                    CodPreVenda = codPreVenda,
                    CodUsuarios = _db.SessionUser.Cod,
                    Data = DateTime.Now,
                    Texto = motivoCancelamento
                }, false);
                _db.SaveChanges();
            }
        }

        /// <summary>
        /// Maps the ERP document's current status to a platform status. The document is joined to
        /// mapping rows of this e-commerce marked AtualizarECommerce, and the first match's
        /// platform code is returned. A missing document or an unmapped status gives null, which
        /// makes AtualizarPedido adopt the platform status instead.
        /// </summary>
        private int? RetornaStatusAtualizacaoPedidoPreVendaEcommerce(int codPedidoPreVendaERP)
        {
            if (this._ecommerce.IntegraCom == IntegraCom.Pedido)
                return (from ped in _db.TAB_Pedidos
                        join EcomS in _db.TAB_EcommerceStatusAtualizacao on ped.Status equals EcomS.CodStatusERP
                        where ped.Cod == codPedidoPreVendaERP
                            && EcomS.CodEcommerce == this._ecommerce.Cod
                            && EcomS.TipoAtualizacaoDocumento == TipoAtualizacaoDocumento.AtualizarECommerce
                        select EcomS.CodStatusEcommerce)?.FirstOrDefault();
            else
                return (from pre in _db.TAB_PreVenda
                        join EcomS in _db.TAB_EcommerceStatusAtualizacao on pre.Status equals (byte)EcomS.CodStatusERP
                        where pre.Cod == codPedidoPreVendaERP
                            && EcomS.CodEcommerce == this._ecommerce.Cod
                            && EcomS.TipoAtualizacaoDocumento == TipoAtualizacaoDocumento.AtualizarECommerce
                        select EcomS.CodStatusEcommerce)?.FirstOrDefault();
        }

        /// <summary>
        /// Reverse mapping: takes a platform status and looks for rows marked AtualizarERP. It
        /// joins the pedido or pre-venda status table so the ERP code comes with its description
        /// for interaction text. Null when nothing matches.
        /// </summary>
        private MV_Status RetornaStatusAtualizacaoPedidoPreVendaERP(int idStatusEcommerce)
        {
            if (this._ecommerce.IntegraCom == IntegraCom.Pedido)
                return (from EcomS in _db.TAB_EcommerceStatusAtualizacao
                        join PedS in _db.TAB_PedidosStatus on EcomS.CodStatusERP equals PedS.Cod
                        where EcomS.CodStatusEcommerce == idStatusEcommerce
                            && EcomS.CodEcommerce == this._ecommerce.Cod
                            && EcomS.TipoAtualizacaoDocumento == TipoAtualizacaoDocumento.AtualizarERP
                        select new MV_Status
                        {
                            CodStatus = EcomS.CodStatusERP,
                            DescricaoStatus = PedS.Descricao
                        })?.FirstOrDefault();
            else
                return (from EcomS in _db.TAB_EcommerceStatusAtualizacao
                        join PreS in _db.TAB_PreVendaConfiguradorStatus on EcomS.CodStatusERP equals PreS.Cod
                        where EcomS.CodStatusEcommerce == idStatusEcommerce
                            && EcomS.CodEcommerce == this._ecommerce.Cod
                            && EcomS.TipoAtualizacaoDocumento == TipoAtualizacaoDocumento.AtualizarERP
                        select new MV_Status
                        {
                            CodStatus = EcomS.CodStatusERP,
                            DescricaoStatus = PreS.Descricao
                        })?.FirstOrDefault();
        }

        /// <summary>
        /// Returns the configured description when the platform status is registered as a
        /// cancellation for this e-commerce, otherwise null; AtualizarPedido treats any non-blank
        /// result as "cancel".
        /// </summary>
        private string RetornaDescricaoStatusCanceladoEcommerce(int statusEcommerce)
        {
            return (from EcomSC in _db.TAB_EcommerceStatusCancelamento
                    where EcomSC.CodEcommerce == this._ecommerce.Cod
                    && EcomSC.IdStatusEcommerceCancelamento == statusEcommerce
                    select EcomSC.DescricaoStatusEcommerce)?.FirstOrDefault();
        }

        private void PostAvancarStatus(int codPedidoPreVenda, bool preVenda)
        {
            try
            {
                var link = $@"{_db.Context.Request.Url.Scheme}://{_db.Context.Request.Url.Authority}{_db.Context.Request.ApplicationPath}";

                // The request body is just the document code serialized as JSON.
                var json = JsonHelper.SerializeObject(codPedidoPreVenda);

                // Without a token configured on the e-commerce record the advance fails; the outer
                // catch turns this into a business exception.
                if (!this._ecommerce.CodTokenAPI.HasValue)
                    throw new Exception("Não é possível realizar o avanço de status sem um token informado na configuração do E-Commerce.");

                // The bearer token is the TAB_TokenAPI row referenced by the e-commerce record.
                var tokenAPI = _db.TAB_TokenAPI.Where(x => x.Cod == this._ecommerce.CodTokenAPI).FirstOrDefault().Token;

                var url = preVenda ? "PreVendaAvancarStatusEcommerce" : "PedidoAvancarStatus";

                json = new Comunicacao(link + "/", "api/" + url, "").asAuthenticationHeaderBaerer(tokenAPI).PostJsonAsync(json);


                var retornoJson = JsonHelper.DeserializeObject<RetornoApi>(json);

                // When the response reports an error, the text of Objeto is preferred as the
                // message, and Erro is used only when Objeto is blank.
                if (!string.IsNullOrWhiteSpace(retornoJson.Erro))
                {
                    if (!string.IsNullOrWhiteSpace(retornoJson.Objeto.ToString()))
                        throw new RegraDeNegocioException(retornoJson.Objeto.ToString());

                    throw new RegraDeNegocioException(retornoJson.Erro);
                }

            }
            catch (Exception ex)
            {
                // Every failure, including HTTP and JSON errors, reaches the caller as a
                // RegraDeNegocioException with the original as inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Tells whether the ERP document already has payment rows; an IntegraCom value other than
        /// the two handled cases yields false.
        /// </summary>
        private bool DocumentoTemPagamentos(int codPedidoPreVenda, IntegraCom documento)
        {
            switch (documento)
            {
                case IntegraCom.PreVenda:
                    return _db.TAB_PreVendaFormasPagamento.Where(x => x.CodPreVenda == codPedidoPreVenda).Any();

                case IntegraCom.Pedido:
                    return _db.TAB_PedidosFormasPagamento.Where(x => x.CodPedidos == codPedidoPreVenda).Any();
            }

            return false;
        }

        /// <summary>
        /// Turns the platform's payments into ERP installment lines. Each payment is matched to
        /// this e-commerce's configured payment mappings, then split into QuantidadeParcelas lines
        /// with due dates. It needs pedido.Pagamentos to be non-null.
        /// </summary>
        public List<MV_FormaPagamento> MontaFormasPagamentoDocumentoEcommerce(Pedido pedido)
        {
            var formasPagamento = new List<MV_FormaPagamento>();

            var formasIds = pedido.Pagamentos.Select(y => y.Id).ToArray();
            var formasDescricao = pedido.Pagamentos.Select(y => y.Descricao).ToArray();

            // A mapping matches when its platform id or its platform description appears among the
            // order's payments; a null mapping id is compared as 0. Card brands are left-joined,
            // so FormaPIX is false when the mapping has no brand.
            var FormasPagamento = (from ecomFP in _db.TAB_EcommerceFormasPagamento
                                   from bc in _db.TAB_BandeirasCartao.Where(x => x.Cod == ecomFP.CodBandeirasCartao).DefaultIfEmpty()
                                   where ecomFP.CodEcommerce == this._ecommerce.Cod
                                      && (formasIds.Contains(ecomFP.IdFormaPagamentoEcommerce ?? 0)
                                       || formasDescricao.Contains(ecomFP.DescricaoFormaPagamentoEcommerce))
                                   select new
                                   {
                                       ecomFP.FormaPagamento,
                                       ecomFP.IntevaloDias,
                                       ecomFP.CodBandeirasCartao,
                                       ecomFP.CodBancos,
                                       ecomFP.CodMeioPagamento,
                                       ecomFP.IdFormaPagamentoEcommerce,
                                       ecomFP.DescricaoFormaPagamentoEcommerce,
                                       FormaPIX = bc == null ? false : bc.FormaPIX,
                                       bc.NaoConsiderarDiasUteisGerarParcelas
                                   }).ToArray();

            // Pairs each matched mapping with each order payment it matches, in memory. A payment
            // matching two mapping rows, one by id and another by description, produces
            // installments twice.
            var formasPagamentoPedidos = (from ecomFP in FormasPagamento
                                          from ecomPag in pedido.Pagamentos
                                              .Where(x => x.Id == ecomFP.IdFormaPagamentoEcommerce
                                                       || x.Descricao == ecomFP.DescricaoFormaPagamentoEcommerce)
                                          select new
                                          {
                                              ecomFP.FormaPagamento,
                                              ecomFP.IntevaloDias,
                                              ecomFP.CodBandeirasCartao,
                                              ecomFP.CodBancos,
                                              ecomFP.CodMeioPagamento,
                                              ecomFP.FormaPIX,
                                              ecomFP.NaoConsiderarDiasUteisGerarParcelas,
                                              ecomPag.Valor,
                                              ecomPag.NSU,
                                              ecomPag.Data,
                                              ecomPag.TipoCartao
                                          })?.ToArray();

            // Zero installments is treated as one, which avoids division by zero; this also
            // changes the caller's pedido.
            if (pedido.QuantidadeParcelas == 0)
                pedido.QuantidadeParcelas = 1;

            foreach (var forma in formasPagamentoPedidos)
            {
                // Example: 100.00 over 3 installments gives 33.33 each, and the 0.01 difference
                // goes to the last one, so it becomes 33.34 and the lines still total 100.00.
                var valorParcelas = ConversorHelper.Round(forma.Valor / pedido.QuantidadeParcelas, 2);
                var valorDiferenca = forma.Valor - (valorParcelas * pedido.QuantidadeParcelas);

                for (int p = 1; p <= pedido.QuantidadeParcelas; p++)
                {
                    // Installment p falls p intervals after the payment date; with a 30-day
                    // interval, installment 2 is due 60 days after it.
                    var dataVencimento = forma.Data.AddDays(forma.IntevaloDias * p);
                    // Dates move to business days when the general config demands it, or for card
                    // payments whose brand does not opt out. The shift is the day count
                    // DateHelper.DiasCorridos returns for that date.
                    if (_db.ConfGeral.GerarVencimentoParcelasEmDiasUteis.GetValueOrDefault() ||
                        forma.FormaPagamento == (byte)TipoPreVendaFormasPagamento.Cartao && !forma.NaoConsiderarDiasUteisGerarParcelas.GetValueOrDefault())
                        dataVencimento = dataVencimento.AddDays(DateHelper.DiasCorridos(dataVencimento, 0, true));

                    formasPagamento.Add(new MV_FormaPagamento
                    {
                        TipoPreVendaFormasPagamento = EnumHelper.RetornaEnum<TipoPreVendaFormasPagamento>(forma.FormaPagamento),
                        TipoPedidosFormasPagamento = ConversorHelper.Byte(forma.FormaPagamento),
                        CodBancos = forma.CodBancos,
                        CodBandeirasCartao = forma.CodBandeirasCartao,
                        CodMeiosPagamentos = forma.CodMeioPagamento,
                        Valor = valorParcelas + (p == pedido.QuantidadeParcelas ? valorDiferenca : 0),
                        NSU = forma.NSU,
                        Data = dataVencimento,
                        ParcelaCartao = ConversorHelper.Byte(forma.FormaPagamento != (byte)TipoPreVendaFormasPagamento.Cartao && forma.FormaPIX ? 0 : p),
                        TotalParcelaCartao = ConversorHelper.Byte(forma.FormaPagamento != (byte)TipoPreVendaFormasPagamento.Cartao && forma.FormaPIX ? 0 : pedido.QuantidadeParcelas),
                        TipoCartao = forma.TipoCartao
                    });
                }
            }

            return formasPagamento;
        }

    }
}
