/*
 * Chooses how a bank exchange runs: by CNAB file (1) or by API (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoComunicacao
    {
        [Description("ArquivoCNAB ")]
        ArquivoCNAB = 1,
        [Description("API")]
        API = 2
    }
}
