/*
 * Operation direction with Entrada at 0, plus Sistema with ERP360 at 0.
 */
namespace Jalritor.Impostos {
    public enum TipoNaturezaOperacao {
        Entrada, Saida
    }

    public enum Sistema {
        ERP360, _1Clic
    }
}
