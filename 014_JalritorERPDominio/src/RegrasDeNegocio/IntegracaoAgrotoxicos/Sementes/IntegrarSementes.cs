/*
 * Reads seed data from the agrochemical integration library: seed categories, and the seed
 * products for a given species code. The constructor keeps the given context or creates one when
 * it is null. Each method reloads settings through ConfiguracoesHelper with the stored type and
 * the extra argument 5, builds a fresh Agrotoxicos client and returns its list, so nothing is
 * cached between calls.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Sementes
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarSementes
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarSementes(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;

            this._tipoIntegracao = tipoIntegracao;
        }

        public List<CategoriaSementes> RetornaCategoriaSementes()
        {
            try
            {
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(this._db, this._tipoIntegracao, 5);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoxicos = new Integracoes.Agrotoxicos.Agrotoxicos(configuracoes);
                return agrotoxicos.RetornaCategoriaSementes();
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// codIntegracaoEstadualEspecie is passed to the client unchanged.
        /// </summary>
        public List<ProdutoSementes> RetornaProdutoSementes(int codIntegracaoEstadualEspecie)
        {
            try
            {
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(this._db, this._tipoIntegracao, 5);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoxicos = new Integracoes.Agrotoxicos.Agrotoxicos(configuracoes);
                return agrotoxicos.RetornaProdutoSementes(codIntegracaoEstadualEspecie);
            }
            catch (Exception ex)
            {
                // Failures are rethrown as RegraDeNegocioException with the caught message and
                // inner exception, as in RetornaCategoriaSementes.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
