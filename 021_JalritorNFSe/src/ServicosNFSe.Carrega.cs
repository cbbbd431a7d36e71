using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// The city services come from the file ServicosNFSe.xml beside the program: one ServicoNFSe
    /// element per city (IBGE code) and environment (1 production, 2 homologation) holding the
    /// SIS_ServicoNFSe fields. A provider with one endpoint for every operation can give it once,
    /// in the URLUnica attribute.
    /// </summary>
    public partial class ServicosNFSe
    {
        public const string ArquivoServicos = "ServicosNFSe.xml";

        /// <summary>
        /// The service of the invoice's issuing city for the invoice's environment, or null when
        /// the city has none.
        /// </summary>
        public SIS_ServicoNFSe CarregaServicoNFSe(CAD_NFSe nfse)
        {
            string caminho = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ArquivoServicos);
            if (!File.Exists(caminho))
                return null;

            ServicosNFSeMunicipios servicos;
            using (var leitor = File.OpenRead(caminho))
                servicos = (ServicosNFSeMunicipios)new XmlSerializer(typeof(ServicosNFSeMunicipios)).Deserialize(leitor);

            SIS_ServicoNFSe servicoNFSe = servicos.Servicos.FirstOrDefault(s => s.CodMunicipioIBGE == nfse.Emi_Cod_MunicipioIBGE
                                                                               && s.Ambiente == nfse.tipopAmbiente);
            var servicoMunicipio = servicoNFSe as ServicoNFSeMunicipio;
            if (servicoMunicipio != null && !string.IsNullOrEmpty(servicoMunicipio.URLUnica))
            {
                if (servicoMunicipio.Ambiente == 1)
                    ConfiguraURLUnicaProvedorProducao(ref servicoNFSe, servicoMunicipio.URLUnica);
                else
                    ConfiguraURLUnicaProvedorHomologacao(ref servicoNFSe, servicoMunicipio.URLUnica);
            }
            return servicoNFSe;
        }
    }

    [XmlRoot("ServicosNFSe")]
    public class ServicosNFSeMunicipios
    {
        [XmlElement("ServicoNFSe")]
        public List<ServicoNFSeMunicipio> Servicos { get; set; } = new List<ServicoNFSeMunicipio>();
    }

    public class ServicoNFSeMunicipio : SIS_ServicoNFSe
    {
        [XmlAttribute]
        public int CodMunicipioIBGE { get; set; }
        [XmlAttribute]
        public int Ambiente { get; set; }
        [XmlAttribute]
        public string URLUnica { get; set; }
    }
}
