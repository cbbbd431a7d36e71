/*
 * Loads a project by key from the database context, failing with a business-rule error when it
 * does not exist, and can copy the stored row into a project entity object. PesquisarEntidade goes
 * through Pesquisar, so both share the same not-found error; the save classes call Pesquisar to
 * resolve a parent project.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class PesquisarProjetos
    {
        DataBaseEntities _db;
        public PesquisarProjetos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find returns null for an unknown key, turned here into a business-rule error, so callers
        /// never receive null.
        /// </summary>
        public crm_TAB_Projetos Pesquisar(int cod)
        {

            crm_TAB_Projetos projeto = _db.crm_TAB_Projetos.Find(cod);

            if (projeto == null)
                throw new RegraDeNegocioException("Projeto pesquisado não foi encontrado.");

            return projeto;
        }

        /// <summary>
        /// Copies the stored fields, creation and completion dates included, into a fresh entity
        /// object that the context does not track.
        /// </summary>
        public Entidades.Projetos PesquisarEntidade(int cod)
        {
            var projeto = Pesquisar(cod);

            var RProjetos = new Entidades.Projetos();

            RProjetos.Cod = projeto.Cod;
            RProjetos.CodAtividadesGrupos = projeto.CodAtividadesGrupos;
            RProjetos.CodClientes = projeto.CodClientes;
            RProjetos.CodProjetosStatus = projeto.CodProjetosStatus;
            RProjetos.CodProjetosTipos = projeto.CodProjetosTipos;
            RProjetos.CodUsuariosResponsavel = projeto.CodUsuariosResponsavel;
            RProjetos.DataCriacao = projeto.DataCriacao;
            RProjetos.DataPrevisaoEntrega = projeto.DataPrevisaoEntrega;
            RProjetos.Descricao = projeto.Descricao;
            RProjetos.HorasPrevista = projeto.HorasPrevista;
            RProjetos.Texto = projeto.Texto;
            RProjetos.DataFinalizacao = projeto.DataFinalizacao;
            RProjetos.CodContatosPatrocinador = projeto.CodContatosPatrocinador;
            RProjetos.CodContatosResponsavelTecnico = projeto.CodContatosResponsavelTecnico;


            return RProjetos;
        }
    }
}
