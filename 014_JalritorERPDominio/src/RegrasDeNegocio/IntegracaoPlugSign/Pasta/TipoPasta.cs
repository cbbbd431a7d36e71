namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Pasta
{
    /// <summary>
    /// The e-signature folder each kind of document goes to (one per TipoDocumentoIntegrar); the
    /// description is the folder's name on the service.
    /// </summary>
    public enum TipoPasta
    {
        [System.ComponentModel.Description("Pedidos")]
        Pedidos = 1,
        [System.ComponentModel.Description("Canhotos NF")]
        CanhotosNF = 2,
        [System.ComponentModel.Description("Duplicatas")]
        Duplicatas = 3,
        [System.ComponentModel.Description("Receituários")]
        Receituarios = 4,
        [System.ComponentModel.Description("Contratos Compra CPR")]
        ContratosCompraCPR = 5,
        [System.ComponentModel.Description("Pré-Venda")]
        PreVenda = 6
    }
}
