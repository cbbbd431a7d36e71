/*
 * Display row for the related-content list: Cod is the owning entry,
 * CodBibliotecaConteudoRelacionadas the related one, shown by Titulo in Ordem.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas.Entidades {
    public class MV_Relacionadas
    {
        public int Cod { get; set; }
        public int CodBibliotecaConteudoRelacionadas { get; set; }
        public string Titulo { get; set; }
        public int Ordem { get; set; }

        public MV_Relacionadas()
        {

        }
    }
}
