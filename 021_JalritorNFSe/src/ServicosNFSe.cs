/*
 * Finds the NFS-e service configuration for each given IBGE city code and lists cancellation
 * reasons for a city. Both public methods build a throwaway CAD_NFSe that holds only the city code
 * and environment type 1, and pass it to CarregaServicoNFSe on a new ServicosNFSe. The city's
 * provider then decides which enum supplies the reasons. The two private URL helpers copy one
 * address into all six service URLs of a service record.
 */
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    public partial class ServicosNFSe
    {
        /// <summary>
        /// Returns one entry per city that has a service; cities for which CarregaServicoNFSe
        /// returns null are skipped, so the list can be shorter than the input. Input order is
        /// kept.
        /// </summary>
        public List<SIS_ServicoNFSe> RetornaServicosNFSe(List<int?> listaCodCidadesIBGE)
        {
            List<SIS_ServicoNFSe> listaRetornar = new List<SIS_ServicoNFSe>();
            foreach (var codCidadeIBGE in listaCodCidadesIBGE)
            {
                CAD_NFSe nfse = new CAD_NFSe();
                // A null code becomes 0 through GetValueOrDefault, so it is still looked up rather
                // than skipped.
                nfse.Emi_Cod_MunicipioIBGE = codCidadeIBGE.GetValueOrDefault();
                // Every lookup uses environment type 1, whatever environment the caller works in.
                nfse.tipopAmbiente = 1;
                SIS_ServicoNFSe sisServicoNFSe = new ServicosNFSe().CarregaServicoNFSe(nfse);
                if (sisServicoNFSe != null)
                {
                    listaRetornar.Add(sisServicoNFSe);
                }
            }

            return listaRetornar;
        }

        /// <summary>
        /// With the default 0, or any city that has no service, the lookup yields null and the
        /// general MotivoCancelamento enum is used.
        /// </summary>
        public List<MV_MotivoCancelamento> RetornarMotivoCancelamentoNFSe(int codCidadeIBGE = 0)
        {
            var motivos = new List<MV_MotivoCancelamento>();

            var nfse = new CAD_NFSe();
            nfse.Emi_Cod_MunicipioIBGE = codCidadeIBGE;
            nfse.tipopAmbiente = 1;
            SIS_ServicoNFSe sisServicoNFSe = new ServicosNFSe().CarregaServicoNFSe(nfse);

            IDictionary<int, string> valoresEnumerado;
            if (sisServicoNFSe != null && sisServicoNFSe.Provedor == Provedor.IssDSF_1_0)
            {
                valoresEnumerado = EnumHelper.RetornaListaDoEnumeradoValores<IssDSF_1_0.MotivoCancelamento>(true);
            }
            else
            {
                valoresEnumerado = EnumHelper.RetornaListaDoEnumeradoValores<MotivoCancelamento>(true);
            }

            foreach (var valor in valoresEnumerado)
            {
                // Each key and description pair becomes one reason, in the order the dictionary
                // enumerates them.
                motivos.Add(MontarMotivo(valor.Key, valor.Value));
            }

            return motivos;
        }

        private MV_MotivoCancelamento MontarMotivo(int codigo, string descricao)
        {
            MV_MotivoCancelamento motivo = new MV_MotivoCancelamento();
            motivo.Cod = codigo;
            motivo.Descricao = descricao;

            return motivo;
        }

        /// <summary>
        /// Points the batch submission, the status, RPS and note queries, and cancellation at the
        /// same address.
        /// </summary>
        private void ConfiguraURLUnicaProvedorProducao(ref SIS_ServicoNFSe servicoNFSe, string urlConfigurar)
        {
            servicoNFSe.URLRecepcionarLoteRPS = urlConfigurar;
            servicoNFSe.URLConsultarSituacaoLoteRPS = urlConfigurar;
            servicoNFSe.URLConsultarNfsePorRPS = urlConfigurar;
            servicoNFSe.URLConsultarNfse = urlConfigurar;
            servicoNFSe.URLConsultarLoteRPS = urlConfigurar;
            servicoNFSe.URLCancelarNfse = urlConfigurar;
        }

        private void ConfiguraURLUnicaProvedorHomologacao(ref SIS_ServicoNFSe servicoNFSe, string urlConfigurar)
        {
            servicoNFSe.URLRecepcionarLoteRPS = urlConfigurar;
            servicoNFSe.URLConsultarSituacaoLoteRPS = urlConfigurar;
            servicoNFSe.URLConsultarNfsePorRPS = urlConfigurar;
            servicoNFSe.URLConsultarNfse = urlConfigurar;
            servicoNFSe.URLConsultarLoteRPS = urlConfigurar;
            servicoNFSe.URLCancelarNfse = urlConfigurar;
        }
    }
}
