/*
 * Creates or updates a project row from a project entity, setting creation and completion dates by
 * status code, and can import a new project with copies of another project's requirements, stages,
 * members and resources. Gravar maps fields, validates, then adds the row or marks it modified;
 * ImportarProjeto calls it without saving and runs each child's save class on the same context, so
 * all stays pending until one SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetos
    {
        private DataBaseEntities _db;
        public GravarProjetos(DataBaseEntities db = null)
        {            
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Edit chooses the path: true loads the stored row by Cod and validates as an update,
        /// false starts a blank row and validates as an insert. The returned entity is tracked by
        /// the context and is saved only when PersisteEntidade is true.
        /// </summary>
        public crm_TAB_Projetos Gravar(Entidades.Projetos projeto, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_Projetos projetoBD = new crm_TAB_Projetos();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (projeto.Edit)
                {
                    projetoBD = _db.crm_TAB_Projetos.Find(projeto.Cod);

                    if (projetoBD == null)
                        throw new RegraDeNegocioException("Cadastro do Projeto não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;

                    // On edit, status code 2 stamps the current time only if no completion date
                    // exists yet, so re-saving keeps the first stamp; status code 1 clears it; any
                    // other code leaves the stored date as it is.
                    if (projeto.CodProjetosStatus == 2 && projetoBD.DataFinalizacao == null)
                    {
                        projetoBD.DataFinalizacao = DateTime.Now;
                    }
                    else if (projeto.CodProjetosStatus == 1)
                    {
                        projetoBD.DataFinalizacao = null;
                    }
                }
                else
                {
                    projetoBD.DataCriacao = DateTime.Now;

                    // A new project gets a completion date at once only when created with status
                    // code 2; otherwise it starts with none.
                    if (projeto.CodProjetosStatus == 2)
                    {
                        projetoBD.DataFinalizacao = DateTime.Now;
                    }
                    else
                    {
                        projetoBD.DataFinalizacao = null;
                    }
                }

                projetoBD.DataPrevisaoEntrega = projeto.DataPrevisaoEntrega;
                projetoBD.CodAtividadesGrupos = projeto.CodAtividadesGrupos;
                projetoBD.CodClientes = projeto.CodClientes;                
                projetoBD.CodProjetosStatus = projeto.CodProjetosStatus;
                projetoBD.CodProjetosTipos = projeto.CodProjetosTipos;
                projetoBD.CodUsuariosResponsavel = projeto.CodUsuariosResponsavel;
                projetoBD.Descricao = projeto.Descricao;
                projetoBD.HorasPrevista = projeto.HorasPrevista;
                projetoBD.Texto = projeto.Texto;
                projetoBD.CodContatosPatrocinador = projeto.CodContatosPatrocinador;
                projetoBD.CodContatosResponsavelTecnico = projeto.CodContatosResponsavelTecnico;
                // Validation runs after every field is copied, so it checks the final values, and
                // before the row is added or marked modified.
                projetoBD.Validar(TipoValidacao, _db);

                if (projeto.Edit)
                    _db.Entry(projetoBD).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_Projetos.Add(projetoBD);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return projetoBD;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exception types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }

        /// <summary>
        /// Each child row read from codProjetosImportar is pointed at the new, still-unsaved
        /// project entity, and the final SaveChanges writes the project and all copies together.
        /// </summary>
        public crm_TAB_Projetos ImportarProjeto(Entidades.Projetos projeto, bool PersisteEntidade, int codProjetosImportar)
        {
            crm_TAB_Projetos projetoBD = Gravar(projeto, false);

            var lProjetosRequisitos = new ConsultarProjetosRequisitos(_db).ConsultaRequisitosProjeto(codProjetosImportar);

            foreach (var requisito in lProjetosRequisitos)
            {
                requisito.crm_TAB_Projetos = projetoBD;
                var gProjetoRequisito = new GravarProjetosRequisitos(_db).Gravar(requisito, false);
                _db.crm_TAB_ProjetosRequisitos.Add(gProjetoRequisito);
            }

            var lProjetosEtapas = new ConsultarProjetosEtapas(_db).ConsultaEtapasProjeto(codProjetosImportar);

            foreach (var etapa in lProjetosEtapas)
            {
                etapa.crm_TAB_Projetos = projetoBD;
                var gProjetoEtapa = new GravarProjetosEtapas(_db).Gravar(etapa, false);
                _db.crm_TAB_ProjetosEtapas.Add(gProjetoEtapa);
            }

            var lProjetosMembro = new ConsultarProjetosMembros(_db).ConsultaMembrosProjeto(codProjetosImportar);

            foreach (var membro in lProjetosMembro)
            {
                membro.crm_TAB_Projetos = projetoBD;
                var gProjetoMembro = new GravarProjetosMembros(_db).Gravar(membro, false);
                _db.crm_TAB_ProjetosMembros.Add(gProjetoMembro);
            }

            // Resources are read with an empty sort expression in descending order; ToList
            // materializes them before the loop starts adding to the context.
            var VprojetoRecurso = new ConsultarProjetosRecursos(_db).CarregarDados(codProjetosImportar, "", System.Web.UI.WebControls.SortDirection.Descending).ToList();

            foreach (var recurso in VprojetoRecurso)
            {
                recurso.crm_TAB_Projetos = projetoBD;
                var gProjetoRecurso = new GravarProjetosRecursos(_db).Gravar(recurso, false);
                _db.crm_TAB_ProjetosRecursos.Add(gProjetoRecurso);
            }

            if (PersisteEntidade)
                _db.SaveChanges();
            return projetoBD;
        }
    }
}
