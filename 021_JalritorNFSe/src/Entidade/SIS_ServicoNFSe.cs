/*
 * Holds the settings for one municipal invoice web service. These are endpoint URLs per operation,
 * city hall display data, provider, credentials, and flags that choose which data the integration
 * requests and how it formats values. CancelarNFSe receives an instance in its constructor and
 * later passes the service settings to Transmissao. The constructor turns GerarCabecalho on and
 * sets decimal formatting to SeguePadrao, while Client_ID and Client_Secret start as empty
 * strings. All other strings start as null and the remaining flags as false.
 */
using System;
using Jalritor.NFS_e.Util;

namespace Jalritor.NFS_e.Entidade
{
    public class SIS_ServicoNFSe : IEntidade
    {

        public SIS_ServicoNFSe()
        {
            GerarCabecalho = true;
            FormatarValoresCasasDecimais = QuantidadeCasasDecimais.SeguePadrao;
        }
        public virtual String URLImpressaoNFSEPrefeitura { get; set; }
        public virtual String URLRecepcionarLoteRPS { get; set; }
        public virtual String URLConsultarSituacaoLoteRPS { get; set; }		
		public virtual String URLConsultarNfsePorRPS { get; set; }
        public virtual String URLConsultarNfse { get; set; }
		public virtual String URLConsultarLoteRPS { get; set; }
        public virtual String URLCancelarNfse { get; set; }
        public virtual String URLGeradorToken { get; set; }
        public virtual String NomePrefeitura { get; set; }
        public virtual String EnderecoPrefeitura { get; set; }
        public virtual String SubTituloPrefeitura { get; set; }
        public virtual String DadosAdicionaisPrefeitura { get; set; }
        public virtual Boolean SolicitarDadosObra { get; set; }
        public virtual Provedor Provedor { get; set; }
        public virtual String BancoPrefeitura { get; set; }
        public virtual String Username { get; set; }
        public virtual String Password { get; set; }
        /// <summary>
        /// Client_ID, Client_Secret and UnidadeGestora are not virtual, unlike the other
        /// properties.
        /// </summary>
        public String Client_ID { get; set; } = String.Empty;
        public String Client_Secret { get; set; } = String.Empty;
        public virtual Boolean SolicitarTokenEmpresa { get; set; }
        public virtual Boolean SolicitarTokenUsuario { get; set; }
        public virtual Boolean SolicitarClient_id_Client_secret { get; set; }
        public virtual Boolean UtilizaCodigoTOM { get; set; }
        public virtual Boolean UtilizaCodigoSEDETEC { get; set; }
        public virtual Boolean UtilizarAutenticacaoBasic { get; set; }
        public virtual Boolean AssinarXML { get; set; }
        public virtual Boolean GerarCabecalho { get; set; }
        public virtual Boolean ServicoCancelamentoNaoImplementado { get; set; }
        public virtual QuantidadeCasasDecimais FormatarValoresCasasDecimais { get; set; }
        public String UnidadeGestora { get; set; }

    }
}
