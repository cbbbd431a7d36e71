/*
 * Stages one crop's state-integration code in the given context, either as a new row or as an
 * update of the row under its Cod. GravarCulturas calls it with persisteEntidade false for each
 * integration of a new crop and passes its own context, so the crop and its codes are written by
 * one SaveChanges. The values are copied onto the entity and its own Validar runs for the insert
 * or update kind. Only then is the row added or marked modified.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Culturas.CulturasIntegracoes
{
    public class GravarCulturasIntegracoes
    {
        private DataBaseEntities _db;

        public GravarCulturasIntegracoes(DataBaseEntities db = null)
        {
            // A context given by the caller is reused so the staged row is saved with the caller's
            // other changes; without one a new context is made.
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        /// <summary>
        /// Cod above zero updates an existing integration (it must exist); otherwise a new one is
        /// added. persisteEntidade false leaves the save to the caller.
        /// </summary>
        public TAB_CulturasIntegracoes Gravar(Entidades.CulturasIntegracoes culturasIntegracoes, bool persisteEntidade)
        {
            Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Incluir;
            TAB_CulturasIntegracoes tabCulturasIntegracoes = new TAB_CulturasIntegracoes();

            if (culturasIntegracoes.Cod > 0)
            {
                tabCulturasIntegracoes = _db.TAB_CulturasIntegracoes.Find(culturasIntegracoes.Cod);
                if (tabCulturasIntegracoes == null)
                    throw new RegraDeNegocioException("Cadastro da Integração não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                tipoValidacao = Util.TipoDeValidacao.Alterar;
            }

            // A crop not saved yet still has Cod zero, so the link goes through the navigation
            // property and EF fills CodCulturas at SaveChanges; otherwise the plain code is set.
            if (culturasIntegracoes.TAB_Culturas != null)
                tabCulturasIntegracoes.TAB_Culturas = culturasIntegracoes.TAB_Culturas;
            else
                tabCulturasIntegracoes.CodCulturas = culturasIntegracoes.CodCulturas;
            tabCulturasIntegracoes.TipoIntegracao = culturasIntegracoes.TipoIntegracao;
            tabCulturasIntegracoes.CodigoIntegracao = culturasIntegracoes.CodigoIntegracao;
            tabCulturasIntegracoes.Descricao = culturasIntegracoes.Descricao;
            // Validation runs before the row is staged, so nothing is added or marked modified
            // when it fails.
            tabCulturasIntegracoes.Validar(tipoValidacao, _db);

            // Marking the found, tracked entity Modified makes EF write every column of it, not
            // only the ones that changed.
            if (tipoValidacao == Util.TipoDeValidacao.Alterar)
                _db.Entry(tabCulturasIntegracoes).State = EntityState.Modified;
            else
                _db.TAB_CulturasIntegracoes.Add(tabCulturasIntegracoes);

            if (persisteEntidade)
                _db.SaveChanges();

            return tabCulturasIntegracoes;
        }
    }
}
