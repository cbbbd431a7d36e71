using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    /// <summary>
    /// Writes a customer's phone (a TAB_Telefones row whose Tabela is "TAB_Clientes").
    /// </summary>
    public class GravarTelefone
    {
        private DataBaseEntities db;

        public GravarTelefone(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Editar updates the phone Cod (its customer stays); otherwise a phone with the given Cod
        /// is added to the customer of TAB_Clientes, or of CodCliente when no entity is given. With
        /// persisteEntidade false the change is only tracked and the caller saves.
        /// </summary>
        public TAB_Telefones Gravar(MV_Telefones telefone, bool persisteEntidade)
        {
            TAB_Telefones tabTelefones;

            if (telefone.Editar)
            {
                tabTelefones = db.TAB_Telefones.Find(telefone.Cod);
                if (tabTelefones == null)
                    throw new RegraDeNegocioException("Telefone não foi encontrado, não foi possível realizar a atualização. Pesquise o cliente novamente.");
            }
            else
            {
                tabTelefones = new TAB_Telefones();
                tabTelefones.Cod = telefone.Cod;
                tabTelefones.Tabela = "TAB_Clientes";

                if (telefone.TAB_Clientes != null)
                    tabTelefones.TAB_Clientes = telefone.TAB_Clientes;
                else
                    tabTelefones.CodCadastro = telefone.CodCliente;

                db.TAB_Telefones.Add(tabTelefones);
            }

            tabTelefones.CodTelefonesTipos = telefone.CodTelefonesTipos;
            tabTelefones.Descricao = telefone.Telefone;
            tabTelefones.DescricaoTelefone = telefone.DescricaoTelefone;
            tabTelefones.EnviarSMS = telefone.EnviarSMS;

            if (persisteEntidade)
                db.SaveChanges();

            return tabTelefones;
        }
    }
}
