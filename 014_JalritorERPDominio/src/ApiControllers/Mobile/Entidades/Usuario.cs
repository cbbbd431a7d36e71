/*
 * Holds a user's code and description, plus linked employee and company codes.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Usuario
    {
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public int CodFuncionario { get; set; }
        
        public int CodEmpresa { get; set; }
    }
}
