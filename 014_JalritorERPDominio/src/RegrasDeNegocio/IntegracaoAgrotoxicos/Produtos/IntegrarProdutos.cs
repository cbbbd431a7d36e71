/*
 * Fetches products from the agrochemical integration by registration number. The constructor falls
 * back to a new DataBaseEntities when none is given and keeps the integration type.
 * RetornaProdutos loads the configuration for that type, with no company or technician, and
 * forwards the number to a new Agrotoxicos client. Failures are thrown again as
 * RegraDeNegocioException.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Produtos
{
    using Produto = Jalritor.Integracoes.Agrotoxicos.Entidades.Produto;
    public class IntegrarProdutos
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarProdutos(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _tipoIntegracao = tipoIntegracao;
        }

        public List<Produto> RetornaProdutos(string numeroRegistroMAPA)
        {
            try
            {
                // numeroRegistroMAPA is not checked here, so null or empty values go to the client
                // unchanged.
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao, null, null);

                return new Jalritor.Integracoes.Agrotoxicos.Agrotoxicos(configuracoes).RetornaProdutos(numeroRegistroMAPA);
            }
            catch (Exception ex)
            {
                // Only the message and the original inner exception are carried into the business
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
