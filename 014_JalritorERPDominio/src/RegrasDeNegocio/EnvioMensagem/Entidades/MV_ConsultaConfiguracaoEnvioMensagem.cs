/*
 * Row of the configuration listing with a company name and provider.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Entidades
{
    public class MV_ConsultaConfiguracaoEnvioMensagem
    {
        public int Cod { get; set; }
        public string Empresa { get; set; }
        public TipoProvedorEnvioMensagem Provedor { get; set; }
        /// <summary>
        /// Holds 0 when the configuration has no company or its company row is missing.
        /// </summary>
        public int CodEmpresa { get; set; }
    }
}
