/*
 * Input for saving an NCM and CST pair; Edit selects an update of row Cod over an insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS.Entidades
{
    public class MV_NCMFundoReformaRS
    {
        public bool Edit { get; set; }

        public int Cod { get; set; }

        public string NCM { get; set; }

        public string CST { get; set; }
    }
}
