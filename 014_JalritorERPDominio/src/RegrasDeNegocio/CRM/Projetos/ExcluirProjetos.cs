/*
 * Deletes a project together with its dependent records: requirements, resources, risks, news,
 * members, stages, files, agenda entries and forecast changes. Each child deleter gets the same
 * context and is told not to save, so all removals, the project's included, are committed by the
 * one SaveChanges at the end. Files on disk are removed only after that save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ExcluirProjetos
    {
        private DataBaseEntities _db;

        public ExcluirProjetos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Regras para exclusão de dados:
        /// crm_TAB_Projetos.Cod.CodProjetos.Exclui.X
        /// </summary>
        public void Excluir(int codProjetos)
        {
            // A missing project stops the call before anything is removed; Validar in deletion
            // mode runs next and can also stop it before any child is touched.
            var modelProjetos = _db.crm_TAB_Projetos.Find(codProjetos);
            if (modelProjetos == null)
                throw new RegraDeNegocioException("Projeto não foi encontrado para realizar a exclusão.");
            modelProjetos.Validar(Util.TipoDeValidacao.Exclusao, _db);

            // Each block collects the child codes into a list first, so the query has finished
            // before the deleter starts removing through the same context; an empty list skips the
            // deleter.
            var codProjetosRequisitos = _db.crm_TAB_ProjetosRequisitos.Where(req => req.CodProjetos == codProjetos).Select(req => req.Cod).ToList();
            if (codProjetosRequisitos.Count() > 0)
                new ExcluirProjetosRequisitos(_db).Excluir(codProjetosRequisitos, false);

            var codProjetosRecursos = _db.crm_TAB_ProjetosRecursos.Where(rec => rec.CodProjetos == codProjetos).Select(rec => rec.Cod).ToList();
            if (codProjetosRecursos.Count() > 0)
                new ExcluirProjetosRecursos(_db).Excluir(codProjetosRecursos, false);

            var codProjetosRiscos = _db.crm_TAB_ProjetosRiscos.Where(risco => risco.CodProjetos == codProjetos).Select(risco => risco.Cod).ToList();
            if (codProjetosRiscos.Count() > 0)
                new ExcluirProjetosRiscos(_db).Excluir(codProjetosRiscos, false);

            var codProjetosNoticias = _db.crm_TAB_ProjetosNoticias.Where(ntc => ntc.CodProjetos == codProjetos).Select(ntc => ntc.Cod).ToList();
            if (codProjetosNoticias.Count() > 0)
                new ExcluirProjetosNoticias(_db).Excluir(codProjetosNoticias, false);

            var codProjetosMembros = _db.crm_TAB_ProjetosMembros.Where(men => men.CodProjetos == codProjetos).Select(men => men.Cod).ToList();
            if (codProjetosMembros.Count() > 0)
                new ExcluirProjetosMembros(_db).Excluir(codProjetosMembros, false);

            var codProjetosEtapas = _db.crm_TAB_ProjetosEtapas.Where(etp => etp.CodProjetos == codProjetos).Select(etp => etp.Cod).ToList();
            if (codProjetosEtapas.Count() > 0)
                new ExcluirProjetosEtapas(_db).Excluir(codProjetosEtapas, false);

            var codProjetosArquivos = _db.crm_TAB_ProjetosArquivos.Where(arq => arq.CodProjetos == codProjetos).Select(arq => arq.Cod).ToList();
            // Starts empty so the disk cleanup after the save is skipped when the project has no
            // files.
            var arquivosExcluidosNoDisco = new List<string>();
            if (codProjetosArquivos.Count() > 0)
                arquivosExcluidosNoDisco = new ExcluirProjetosArquivos(_db).Excluir(codProjetosArquivos, false);

            var codProjetosAgenda = _db.crm_TAB_ProjetosAgenda.Where(agenda => agenda.CodProjetos == codProjetos).Select(agenda => agenda.Cod).ToList();
            if (codProjetosAgenda.Count() > 0)
                new ExcluirProjetosAgenda(_db).Excluir(codProjetosAgenda, false);

            var codProjetosAlteracoesPrevisao = _db.crm_TAB_ProjetosAlteracoesPrevisao.Where(projetosAlteracoes => projetosAlteracoes.CodProjetos == codProjetos).Select(projetosAlteracoes => projetosAlteracoes.Cod).ToList();
            if (codProjetosAlteracoesPrevisao.Count() > 0)
                new Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Previsao.ExcluirAlteracaoPrevisao(_db).Excluir(codProjetosAlteracoesPrevisao, false);

            // If any child lookup or validation threw earlier, this point is never reached and
            // nothing has been saved, though a caller-supplied context still holds the pending
            // removals.
            _db.crm_TAB_Projetos.Remove(modelProjetos);
            _db.SaveChanges();
            // Running after SaveChanges means a failed save leaves the files on disk untouched.
            if (arquivosExcluidosNoDisco.Count() > 0)
                new ExcluirProjetosArquivos(_db).ExcluirArquivoDisco(arquivosExcluidosNoDisco);
        }
    }
}
