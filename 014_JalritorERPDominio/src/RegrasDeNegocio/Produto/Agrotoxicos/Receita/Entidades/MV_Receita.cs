/*
 * Flat read model of a receipt with its active flag, crop and application type description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades
{
    public class MV_Receita
    {
        public bool Ativo { get; set; }
        public int Cod { get; set; }
        public string Cultura { get; set; }
        public string DescricaoTiposAplicacaoAgrotoxicos { get; set; }
    }
}
