/*
 * Carries a camera's data between the screen and the camera rules. GravarCamera copies every field
 * except DescricaoMomentoCaptura onto the stored entity, and a Cod of 0 or less means a new
 * camera.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Cameras.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras.Entidades
{
    public sealed class MV_Camera
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodGraosBalanca { get; set; }        
        public string Endereco { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }

        public MomentoCapturaCameras MomentoCaptura { get; set; }
        public TipoIntegracaoCamera TipoIntegracaoCamera { get; set; }
                
        public string DescricaoMomentoCaptura { get; set; }
    }
}
