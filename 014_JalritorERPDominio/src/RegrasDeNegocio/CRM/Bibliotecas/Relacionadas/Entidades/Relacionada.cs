/*
 * Input for GravarRelacionadas.Gravar: the owning content code and the code of the content to
 * link.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas.Entidades
{
    public class Relacionada {
        public int CodBibliotecaConteudo { get; set; }
        public int CodBibliotecaConteudoRelacionadas { get; set; }

        public Relacionada() {

        }
    }
}
