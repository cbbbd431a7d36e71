/*
 * Loads three SIGEN lookup tables (packaging volumes, measurement units and dosage units) and maps
 * each into the shared UnidadeMedida entity with a Cod and a formatted Descricao. Each public
 * Retorna method calls a private Get method. That method requests the configured base URL plus its
 * own Pesquisar path, deserializes the reply into the matching model wrapper and returns its list.
 * Errors of any kind are passed to SIGENHelper.TrataErro: business-rule and general exceptions
 * send only their message, while a WebException is sent whole. Whatever was added before a failure
 * is returned, so callers may receive an empty or partial list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.UnidadesMedidas.Model;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.UnidadesMedidas
{
    class IntegrarUnidadesMedidas
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN { get; set; }

        internal IntegrarUnidadesMedidas(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal List<UnidadeMedida> RetornaVolumesEmbalagens()
        {
            var listaRetorno = new List<UnidadeMedida>();

            try
            {
                // A null list from the deserializer makes the foreach throw, and the general catch
                // handles it like any other failure.
                var listaVolumesEmbalagens = GetVolumesEmbalagens();

                foreach (var item in listaVolumesEmbalagens)
                {
                    // Cod uses idAgrotoxicoMedida, not cdUnidadeMedida, so id 3 with abbreviation
                    // L and description Galão gives "3 - L - Galão".
                    listaRetorno.Add(new UnidadeMedida
                    {
                        Cod = item.idAgrotoxicoMedida,
                        Descricao = string.Format("{0} - {1} - {2}", item.idAgrotoxicoMedida, item.sgUnidadeMedida, item.dsDescricao)
                    });
                }
            }

            catch (RegraDeNegocioException erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }
            catch (System.Net.WebException erroWeb)
            {
                SIGENHelper.TrataErro(erroWeb);
            }
            catch (Exception erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }

            return listaRetorno;
        }

        internal List<UnidadeMedida> RetornaUnidadesMedidas()
        {
            var listaRetorno = new List<UnidadeMedida>();
            List<Unidademedida> listaUnidadesMedidas;

            try
            {
                listaUnidadesMedidas = GetUnidadesMedidas();

                // Only this lookup is sorted, by ascending idUnidadeMedida; the other two keep the
                // order in which the server returned them.
                listaUnidadesMedidas = listaUnidadesMedidas.OrderBy(x => x.idUnidadeMedida).ToList();

                foreach (var item in listaUnidadesMedidas)
                {
                    // The description order here is id, then description, then abbreviation,
                    // unlike the packaging volumes, so id 2 with Quilograma and kg gives "2 -
                    // Quilograma - kg".
                    listaRetorno.Add(new UnidadeMedida
                    {
                        Cod = item.idUnidadeMedida,
                        Descricao = string.Format("{0} - {1} - {2}", item.idUnidadeMedida, item.dsUnidadeMedida, item.sgUnidadeMedida)
                    });
                }
            }
            catch (RegraDeNegocioException erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }
            catch (System.Net.WebException erroWeb)
            {
                SIGENHelper.TrataErro(erroWeb);
            }
            catch (Exception erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }

            return listaRetorno;
        }

        internal List<UnidadeMedida> RetornaUnidadesMedidasDosagem()
        {
            var listaRetorno = new List<UnidadeMedida>();

            try
            {
                var listaUnidadesMedidasDosagem = GetUnidadesMedidasDosagem();

                foreach (var item in listaUnidadesMedidasDosagem)
                {
                    // Cod comes from idUnidadeDerivada and Descricao uses only dsGrandeza, so id 5
                    // with dsGrandeza Volume gives "5 - Volume".
                    listaRetorno.Add(new UnidadeMedida
                    {
                        Cod = item.idUnidadeDerivada,
                        Descricao = string.Format("{0} - {1}", item.idUnidadeDerivada, item.dsGrandeza)
                    });
                }
            }
            catch (RegraDeNegocioException erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }
            catch (System.Net.WebException erroWeb)
            {
                SIGENHelper.TrataErro(erroWeb);
            }
            catch (Exception erro)
            {
                SIGENHelper.TrataErro(erro.Message);
            }

            return listaRetorno;
        }

        /// <summary>
        /// Each Get builds a new Comunicacao for every call, and this class keeps no fetched result
        /// between calls, so every Retorna call queries the server again.
        /// </summary>
        private List<Agrotoxicomedida> GetVolumesEmbalagens()
        {
            var controller = "/AgrotoxicoMedida/Pesquisar";

            var resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, controller).GetAsync();

            return JsonHelper.DeserializeObject<VolumesEmbalagens>(resultado).agrotoxicoMedida;
        }

        private List<Unidademedida> GetUnidadesMedidas()
        {
            var controller = "/UnidadeMedida/Pesquisar";

            var resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, controller).GetAsync();

            return JsonHelper.DeserializeObject<Model.UnidadesMedidas>(resultado).UnidadeMedidas;
        }

        private List<Unidade> GetUnidadesMedidasDosagem()
        {
            var controller = "/UnidadeDerivada/Pesquisar";

            var resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, controller).GetAsync();

            // The dosage units come from the UnidadeDerivada endpoint and are read from the
            // unidades property of the wrapper.
            return JsonHelper.DeserializeObject<UnidadesMedidasDosagem>(resultado).unidades;
        }

    }
}
