/*
 * Creates or updates a project agenda entry through a context that can be shared with other
 * classes. When editing, Gravar loads the existing row. It then takes the project and responsible
 * contact from the input or the database, copies the fields and validates. Finally it adds the row
 * or marks it modified, and it saves only when PersisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos {
    public class GravarProjetosAgenda {

        private DataBaseEntities _db;

        public GravarProjetosAgenda(DataBaseEntities db = null) {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public crm_TAB_ProjetosAgenda Gravar(ProjetosAgenda agenda, bool PersisteEntidade) {
            try {
                var gravarAgenda = new crm_TAB_ProjetosAgenda();
                var tipoValidacao = TipoDeValidacao.Novo;
                if (agenda.Edit) {
                    // Editing loads the row by Cod; a missing row stops the call with a business
                    // error before any field is copied, and validation switches to the update
                    // rules.
                    gravarAgenda = _db.crm_TAB_ProjetosAgenda.Find(agenda.Cod);
                    if (gravarAgenda == null)
                        throw new RegraDeNegocioException("Agenda não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Atualizar;
                }

                crm_TAB_Projetos projeto = null;
                TAB_Contatos usuarioResponsavel = null;

                if (agenda.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(agenda.CodProjetos);
                else projeto = agenda.crm_TAB_Projetos;
                if (agenda.TAB_Contatos == null)
                    usuarioResponsavel = _db.TAB_Contatos.Find(agenda.CodUsuariosResponsavel);
                else usuarioResponsavel = agenda.TAB_Contatos;

                gravarAgenda.CodProjetos = agenda.CodProjetos;
                gravarAgenda.crm_TAB_Projetos = projeto;
                gravarAgenda.CodUsuariosResponsavel = agenda.CodUsuariosResponsavel;
                gravarAgenda.TAB_Contatos = usuarioResponsavel;
                gravarAgenda.Descricao = agenda.Descricao;
                gravarAgenda.DataHoraInicio = agenda.DataHoraInicio;
                // DateTime.MinValue is treated as no end time and stored as null.
                gravarAgenda.DataHoraFim = agenda.DataHoraFim == DateTime.MinValue ? null : agenda.DataHoraFim;

                gravarAgenda.Validar(tipoValidacao, _db);

                if (agenda.Edit)
                    _db.Entry(gravarAgenda).State = System.Data.Entity.EntityState.Modified;
                else _db.crm_TAB_ProjetosAgenda.Add(gravarAgenda);

                // With false, the change stays pending in the context, so a caller sharing it can
                // commit several records in one SaveChanges.
                if (PersisteEntidade)
                    _db.SaveChanges();

                return gravarAgenda;
            }
            catch (RegraDeNegocioException ex) {
                // Only business errors are rewrapped, keeping the message and the original as the
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
