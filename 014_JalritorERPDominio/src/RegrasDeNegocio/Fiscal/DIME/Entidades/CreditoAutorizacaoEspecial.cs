/*
 * Plain record of four settable values; Sequencia, Valor and Origem default to 0 and Identificacao
 * to null.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades
{
    public class CreditoAutorizacaoEspecial
    {

        public CreditoAutorizacaoEspecial()
        {

        }

        public int Sequencia { get; set; }

        public string Identificacao { get; set; }

        public decimal Valor { get; set; }

        public int Origem { get; set; }
    }
}
