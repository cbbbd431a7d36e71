/*
 * Read model with the key, the model code and the name of a version.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Versoes.Entidades
{
    public class MV_ECFVersoes
    {
        public int Cod { get; set; }
        public int CodECFModelos { get; set; }
        public string Nome { get; set; }
    }
}
