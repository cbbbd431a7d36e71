/*
 * Fetches packaging volumes and unit-of-measure lists from the agrochemical service chosen at
 * construction. Each public method loads settings through ConfiguracoesHelper with no company or
 * technician code, builds a new service client from them and returns its list. Any exception,
 * missing settings included, is rethrown as RegraDeNegocioException carrying the original message
 * and inner exception.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.UnidadesMedidas
{
    using Integracoes = Jalritor.Integracoes;
    public class IntegrarUnidadesMedidas
    {
        private DataBaseEntities _db;
        private TipoIntegracao _tipoIntegracao;

        public IntegrarUnidadesMedidas(DataBaseEntities db, TipoIntegracao tipoIntegracao)
        {
            // Same context rule as the crop integration: a null context means a new one is created
            // and kept in _db.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _tipoIntegracao = tipoIntegracao;
        }


        public List<Integracoes.Agrotoxicos.Entidades.UnidadeMedida> RetornaVolumesEmbalagens()
        {
            try
            {
                // Settings are reloaded from the database on every call, so configuration changes
                // take effect without rebuilding this object.
                var config = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao);

                Integracoes.Agrotoxicos.Agrotoxicos agrotoIntegracao = new Integracoes.Agrotoxicos.Agrotoxicos(config);

                return agrotoIntegracao.RetornaVolumesEmbalagens();

            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }


        public List<Integracoes.Agrotoxicos.Entidades.UnidadeMedida> RetornaUnidadesMedidas(TipoUnidadesMedidas tipoUnidadesMedidas)
        {
            try
            {
                // Settings load before the unit type is mapped, so missing configuration fails
                // first, whatever unit type was requested.
                var config = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao);

                Jalritor.Integracoes.Agrotoxicos.Entidades.Enumerados.TipoUnidadesMedidas tipo;

                // This maps the domain enum to the integration library's enum with matching member
                // names, because they are distinct types.
                switch (tipoUnidadesMedidas)
                {
                    case TipoUnidadesMedidas.Area_Tratar:
                        tipo = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoUnidadesMedidas.Area_Tratar;
                        break;
                    case TipoUnidadesMedidas.Embalagem:
                        tipo = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoUnidadesMedidas.Embalagem;
                        break;
                    case TipoUnidadesMedidas.Dosagem:
                        tipo = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoUnidadesMedidas.Dosagem;
                        break;
                    // Any value not listed above falls back to Dosagem, so an unknown unit type
                    // still queries the service as dosage units instead of failing.
                    default:
                        tipo = Integracoes.Agrotoxicos.Entidades.Enumerados.TipoUnidadesMedidas.Dosagem;
                        break;
                }

                Integracoes.Agrotoxicos.Agrotoxicos agrotoIntegracao = new Integracoes.Agrotoxicos.Agrotoxicos(config);

                return agrotoIntegracao.RetornaUnidadesMedidas(tipo);
            }
            catch (Exception ex)
            {
                // Wrapped like the other methods; the original exception object is dropped and
                // only its message and inner exception remain.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
