/*
 * Holds an employee code and description, set in the constructor and read-only outside the class.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    public class MV_Funcionario
    {
        public MV_Funcionario(int cod, string descricao)
        {
            Cod = cod;
            Descricao = descricao;
        }

        public int Cod { get; private set; }
        public string Descricao { get; private set; }
    }
}
