/*
 * Holds one fiscal adjustment code entry of an ICMS rule for saving; Edit picks update or insert,
 * and an attached TAB_RegrasICMS replaces CodRegrasICMS.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal.Entidades
{
    public class MV_CodigoAjusteFiscalRegrasICMS
    {
        public int Cod { get; set; } //nullable tava dando erro na API do excel

        public int CodRegrasICMS { get; set; }

        public string CodigoAjusteFiscal { get; set; }

        public decimal AliquotaCreditoAjuste { get; set; }

        public bool Edit { get; set; }

        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }
    }
}
