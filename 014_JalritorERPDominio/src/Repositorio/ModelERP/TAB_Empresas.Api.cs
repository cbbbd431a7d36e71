// Members of TAB_Empresas that the PDV (Calterio) and mobile APIs read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public string InscricaoMunicipal { get; set; }
        public string CNAE { get; set; }
        /// <summary>
        /// "0" industry, "1" services, "2" trade.
        /// </summary>
        public string TipoAtividade { get; set; }
        public string Responsavel { get; set; }
        public DateTime? DataInicioEnvioArquivosPAF { get; set; }
        public int? CodProdutosPrecosTiposMinimo { get; set; }
        public string EspeciePadraoTransportador { get; set; }
        public byte[] CertificadoDigitalBytes { get; set; }
        public int? CodMatriz { get; set; }
    }
}
