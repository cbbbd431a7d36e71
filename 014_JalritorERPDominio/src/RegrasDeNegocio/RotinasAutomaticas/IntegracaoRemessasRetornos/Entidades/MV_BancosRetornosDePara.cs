/*
 * Plain data carrier with a code, a description, and Agencia and Conta text values; it holds no
 * logic.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos.Entidades
{
    public class MV_BancosRetornosDePara
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string Agencia { get; set; }

        public string Conta { get; set; }
    }
}
