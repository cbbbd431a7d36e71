/*
 * Models one agrochemical application type by code and description, with an Edit flag.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos.Entidades
{
    public class MV_TiposAplicacaoAgrotoxicos
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
