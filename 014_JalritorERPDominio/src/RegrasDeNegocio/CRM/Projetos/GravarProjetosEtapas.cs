/*
 * Inserts or updates a project stage row from a stage entity: on edit the stored row is loaded by
 * Cod, the parent project is taken from the entity or looked up by CodProjetos, fields are copied
 * and validated, and the row is added or marked modified. Saving happens only when
 * PersisteEntidade is true, which lets callers such as ImportarProjeto batch several writes on one
 * shared context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class GravarProjetosEtapas
    {
        private DataBaseEntities _db;
        public GravarProjetosEtapas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public crm_TAB_ProjetosEtapas Gravar(ProjetosEtapas etapa, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_ProjetosEtapas etapabd = new crm_TAB_ProjetosEtapas();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (etapa.Edit)
                {
                    etapabd = _db.crm_TAB_ProjetosEtapas.Find(etapa.Cod);

                    if (etapabd == null)
                        throw new RegraDeNegocioException("Etapa não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                crm_TAB_Projetos projeto = null;

                // A project entity already attached to the stage, such as one not yet saved, is
                // used as is; only otherwise is the project fetched, and an unknown CodProjetos
                // raises a business-rule error from that lookup.
                if (etapa.crm_TAB_Projetos == null)
                    projeto = new PesquisarProjetos(_db).Pesquisar(etapa.CodProjetos);
                else
                    projeto = etapa.crm_TAB_Projetos;


                etapabd.CodProjetos = etapa.CodProjetos;
                etapabd.crm_TAB_Projetos = projeto;
                etapabd.Nivel = etapa.Nivel;
                etapabd.Descricao = etapa.Descricao;
                etapabd.DataPrevisao = etapa.DataPrevisao;
                etapabd.MinutosPrevistos = etapa.MinutosPrevistos;


                etapabd.Validar(TipoValidacao, _db);

                if (etapa.Edit)
                    _db.Entry(etapabd).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.crm_TAB_ProjetosEtapas.Add(etapabd);

                if (PersisteEntidade)
                    _db.SaveChanges();
                return etapabd;
            }
            catch (RegraDeNegocioException ex)
            {
                // Same message rethrown with the original as inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }
    }
}
