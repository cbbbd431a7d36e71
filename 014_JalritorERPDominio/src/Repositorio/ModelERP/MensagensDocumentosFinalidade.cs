/*
 * Tells where a document message is used: in fiscal configurations (1) or when issuing an invoice
 * (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum MensagensDocumentosFinalidade
    {
        [Description("Configurações Fiscais")]
        ConfiguracoesFiscais = 1,
        [Description("Emissão de Nota Fiscal")]
        EmissaoNotaFiscal = 2
    }
}
