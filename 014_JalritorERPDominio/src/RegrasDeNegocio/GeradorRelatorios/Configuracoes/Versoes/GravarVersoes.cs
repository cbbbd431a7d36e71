/*
 * Inserts or updates a report-generator version from an MV_Versoes, validates it, optionally saves
 * it, then registers the linked report in the menu. A positive Cod selects update mode; any other
 * value selects insert. When persisteEntidade is false, the entity is only tracked on the context,
 * and saving is left to whoever shares that context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{
    public class GravarVersoes
    {
        private readonly DataBaseEntities _db;
        public GravarVersoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosVersoes Gravar(MV_Versoes mvVersao, bool persisteEntidade)
        {
            TAB_GeradorRelatoriosVersoes versao = new TAB_GeradorRelatoriosVersoes();
            TipoDeValidacao tipoDeValidacaoEntidade = TipoDeValidacao.Inclusao;
            
            // On update, only CodGeradorRelatorios and Status are taken from the view model. Text,
            // creator, creation date and version number keep their stored values. A code that no
            // longer exists raises RegraDeNegocioException.
            if (mvVersao.Cod > 0)
            {
                tipoDeValidacaoEntidade = TipoDeValidacao.Alteracao;

                versao = _db.TAB_GeradorRelatoriosVersoes.Find(mvVersao.Cod);

                if (versao == null)
                    throw new RegraDeNegocioException("Versão não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }
            else
            {
                versao.Texto = mvVersao.Texto;
                versao.CodUsuariosCriacao = _db.SessionUser.Cod;
                versao.DataCriacao = DateTime.Now;
                // For a new version with no report, GetValueOrDefault passes 0 to
                // RetornaProximaVersao.
                versao.Versao = new PesquisarVersao(_db).RetornaProximaVersao(mvVersao.CodGeradorRelatorios.GetValueOrDefault());
            }

            versao.CodGeradorRelatorios = mvVersao.CodGeradorRelatorios;
            versao.Status = mvVersao.Status;
            // Validation runs with the mode chosen above, before the entity is added or marked as
            // modified.
            versao.Validar(tipoDeValidacaoEntidade, _db);

            if (tipoDeValidacaoEntidade == TipoDeValidacao.Alteracao)
                _db.Entry(versao).State = System.Data.Entity.EntityState.Modified;
            else
                _db.TAB_GeradorRelatoriosVersoes.Add(versao);

            if (persisteEntidade)
                _db.SaveChanges();

            // This call runs in both modes, after the optional save, and receives the version's
            // linked report entity.
            new RegistrarMenu(_db).RegistraRelatorioMenu(versao.TAB_GeradorRelatorios);

            return versao;
        }
    }
}
