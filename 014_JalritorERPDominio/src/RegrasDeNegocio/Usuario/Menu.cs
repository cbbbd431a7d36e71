using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    /// <summary>
    /// Writes and removes entries of the system menu (TAB_Menu), such as the screens the report
    /// generator registers for its reports.
    /// </summary>
    public class Menu
    {
        private readonly DataBaseEntities _db;

        public Menu(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Inserts the entry, or updates the one with its Cod when Edit is set; with
        /// persisteEntidade false the change stays in the context for the caller to save.
        /// </summary>
        public TAB_Menu GravarMenu(MV_Menu mvMenu, bool persisteEntidade)
        {
            TAB_Menu tabMenu = new TAB_Menu();
            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inclusao;

            if (mvMenu.Edit)
            {
                tipoDeValidacao = TipoDeValidacao.Alteracao;
                tabMenu = _db.TAB_Menu.Find(mvMenu.Cod);
                if (tabMenu == null)
                    throw new RegraDeNegocioException("Menu não foi encontrado, não foi possível realizar a atualização.");
            }
            else
                tabMenu.Cod = mvMenu.Cod;

            tabMenu.CodMenuSelecionar = mvMenu.CodMenuSelecionar;
            tabMenu.Descricao = mvMenu.Descricao;
            tabMenu.PaginaChamar = mvMenu.PaginaChamar;
            tabMenu.Ativo = mvMenu.Ativo;
            tabMenu.Visivel = mvMenu.Visivel;
            tabMenu.Ordem = mvMenu.Ordem;
            tabMenu.ToolTipTop = mvMenu.ToolTipTop;
            tabMenu.Icone = mvMenu.Icone;
            tabMenu.Imagem = mvMenu.Imagem;
            tabMenu.Mosaico = mvMenu.Mosaico;
            tabMenu.CodMenuTipo = mvMenu.CodMenuTipo;
            tabMenu.CodMenuSubTipo = mvMenu.CodMenuSubTipo;

            tabMenu.Validar(tipoDeValidacao, _db);

            if (tipoDeValidacao == TipoDeValidacao.Inclusao)
                _db.TAB_Menu.Add(tabMenu);

            if (persisteEntidade)
                _db.SaveChanges();

            return tabMenu;
        }

        /// <summary>
        /// Removes the entry with this code, with its users' accesses; a code with no entry is left
        /// alone.
        /// </summary>
        public void ExcluirMenu(int codMenu, bool persisteEntidade)
        {
            TAB_Menu tabMenu = _db.TAB_Menu.Find(codMenu);
            if (tabMenu == null)
                return;

            tabMenu.Validar(TipoDeValidacao.Exclusao, _db);
            _db.TAB_Menu.Remove(tabMenu);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Whether the signed-in user has the menu entry among his menus (TAB_UsuariosMenu).
        /// </summary>
        public bool VerificaAcesso(int codMenu)
        {
            int codUsuario = _db.SessionUser?.Cod ?? 0;
            return _db.TAB_UsuariosMenu.Any(um => um.CodUsuarios == codUsuario && um.CodMenu == codMenu);
        }
    }
}
