/*
 * Fetches the crop list from the agrochemical service chosen at construction. Settings are loaded
 * from the database on each call, and any failure is rethrown as RegraDeNegocioException.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Culturas
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarCulturas
    {
        private DataBaseEntities _db;
        private TipoIntegracao _tipoIntegracao;

        public IntegrarCulturas(DataBaseEntities db, TipoIntegracao tipoIntegracao)
        {
            // A null context is replaced with a new one that this instance keeps in _db.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _tipoIntegracao = tipoIntegracao;
        }


        /// <summary>
        /// Retorna uma lista de culturas no serviço.
        /// </summary>
        public List<Integracoes.Agrotoxicos.Entidades.Cultura> RetornaCulturas()
        {
            try
            {
                // No company or technician code is passed, so the settings come from a company
                // with a positive environment type for the service, and the per-company credential
                // checks are skipped.
                var config = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoIntegracao = new Integracoes.Agrotoxicos.Agrotoxicos(config);

                return agrotoIntegracao.RetornaCulturas();

            }
            catch (Exception ex)
            {
                // Only the message and the inner exception are carried over; the caught exception
                // itself is not kept as the inner one.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
