/*
 * Flat row for the grain CPR contract list, with the client's name and with nullable database
 * columns turned into 0.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.Entidades {

    public class MV_ContratosGraosCPR {

        public int Cod { get; set; }
        public int Numero { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }

        public string Cliente { get; set; }

        public int Quantidade { get; set; }
        public decimal Preco { get; set; }

        public int Safra { get; set; }

    }

}
