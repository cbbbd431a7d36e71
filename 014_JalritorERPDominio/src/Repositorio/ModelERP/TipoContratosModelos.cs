/*
 * Types contract templates: purchase contract or CPR, plain contract, power of attorney, CPR
 * settlement, CPR transfer, orders, and invoice auxiliary documents. Three members carry
 * ModulosHelper, all with the same module, ModuloMenu.CarregamentoDesembarco; the other four carry
 * none.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
    using static AtualizacaoDataBase.Enumerados.ModuloMenuEnum;

    public enum TipoContratosModelos
    {
        [Description("Contrato de Compra / CPR")]
        [ModulosHelper(ModuloMenu.CarregamentoDesembarco)]
        ContratoCompraCPR = 1,
        [Description("Contrato")]
        Contrato = 2,
        [Description("Procuração")]
        Procuracao = 3,
        [Description("Contratos CPR - Baixa")]
        [ModulosHelper(ModuloMenu.CarregamentoDesembarco)]
        ContratoCPRBaixa = 4,
        [Description("Contratos CPR - Transferência")]
        [ModulosHelper(ModuloMenu.CarregamentoDesembarco)]
        ContratoCPRTransferencia = 5,
        [Description("Pedidos")]
        Pedidos = 6,
        [Description("Nota Fiscal – Documentos Auxiliares")]
        NotaFiscalDocumentosAuxiliares = 7,
    }
}
