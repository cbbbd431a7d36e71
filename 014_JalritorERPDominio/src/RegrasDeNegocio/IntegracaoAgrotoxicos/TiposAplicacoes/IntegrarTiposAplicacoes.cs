/*
 * Returns the application types from the agrochemical integration library for one integration
 * type. On each call it loads settings from the database context it was given, or from a new one
 * when that was null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.TiposAplicacoes
{
    using Integracoes = Jalritor.Integracoes;
    /// <summary>
    /// Declared without an access modifier, so it is internal and usable only inside this assembly.
    /// </summary>
    class IntegrarTiposAplicacoes
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarTiposAplicacoes(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;

            this._tipoIntegracao = tipoIntegracao;
        }

        public List<TipoAplicacao> RetornaTiposAplicaoes()
        {
            try
            {
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(this._db, this._tipoIntegracao);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoxicos = new Integracoes.Agrotoxicos.Agrotoxicos(configuracoes);
                return agrotoxicos.RetornaTiposAplicacoes();
            }
            catch (Exception ex)
            {
                // Errors from loading settings or from the client come out as
                // RegraDeNegocioException carrying the message and the caught exception's inner
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
