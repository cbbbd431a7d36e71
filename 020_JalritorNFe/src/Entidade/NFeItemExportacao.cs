/*
 * Holds one export entry of an NFeItem: NumeroDrawn, registration number, access key and quantity,
 * stored as assigned, with no logic.
 */
namespace Jalritor.NF_e.Entidade {
    public class NFeItemExportacao {

        public string Id { get; set; }
        public string NumeroDrawn { get; set; }
        public string NumeroRegistroExp { get; set; }
        public string ChaveAcesso { get; set; }
        public decimal QuantidadeExp { get; set; }

        public NFeItemExportacao() {

        }
    }
}
