/*
 * Fetches the diagnosis list from the agrochemical integration library for one integration type.
 * The constructor keeps the given context, or creates a new DataBaseEntities when it is null, and
 * stores the type. RetornaDiagnosticos then loads settings from that context and type, builds an
 * Agrotoxicos client from them and returns the client's list.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Diagnosticos
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarDiagnosticos
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarDiagnosticos(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;

            this._tipoIntegracao = tipoIntegracao;
        }

        public List<Integracoes.Agrotoxicos.Entidades.Diagnostico> RetornaDiagnosticos()
        {
            try
            {
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(this._db, this._tipoIntegracao);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoxicos = new Integracoes.Agrotoxicos.Agrotoxicos(configuracoes);
                return agrotoxicos.RetornaDiagnosticos();
            }
            catch (Exception ex)
            {
                // Any failure, including one while loading settings, comes out as
                // RegraDeNegocioException. It carries the caught message and the caught
                // exception's InnerException, not the caught exception itself.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
