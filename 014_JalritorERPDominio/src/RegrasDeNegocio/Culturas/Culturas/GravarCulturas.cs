using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Culturas.CulturasIntegracoes;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Culturas.Culturas
{
    public class GravarCulturas
    {
        private DataBaseEntities _db;

        public GravarCulturas(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        /// <summary>
        /// Cod above zero updates an existing crop (it must exist); otherwise a new one is added
        /// together with the integration codes it carries. Integrations are written only on insert.
        /// </summary>
        public TAB_Culturas Gravar(Entidades.Culturas cultura, bool persisteEntidade)
        {
            Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Incluir;
            TAB_Culturas tabCulturas = new TAB_Culturas();

            if (cultura.Cod > 0)
            {
                tabCulturas = _db.TAB_Culturas.Find(cultura.Cod);
                if (tabCulturas == null)
                    throw new RegraDeNegocioException("Cadastro da Cultura não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                tipoValidacao = Util.TipoDeValidacao.Alterar;
            }

            tabCulturas.Descricao = cultura.Descricao;
            tabCulturas.CodCulturasTipos = cultura.CodCulturasTipos;
            tabCulturas.CodEspeciesSementes = cultura.CodEspeciesSementes;
            tabCulturas.CodCulturasIntegracaoReceituarioPortal = cultura.CodCulturasIntegracaoReceituarioPortal;
            tabCulturas.Validar(tipoValidacao, _db);

            if (tipoValidacao == Util.TipoDeValidacao.Alterar)
                _db.Entry(tabCulturas).State = EntityState.Modified;
            else
            {
                _db.TAB_Culturas.Add(tabCulturas);

                foreach (CulturasIntegracoes.Entidades.CulturasIntegracoes integracao in cultura.CulturasIntegracoes)
                {
                    // The new crop has no Cod until SaveChanges: the integration is linked through
                    // the navigation property and EF fills the key.
                    integracao.TAB_Culturas = tabCulturas;
                    new GravarCulturasIntegracoes(_db).Gravar(integracao, false);
                }
            }

            if (persisteEntidade)
                _db.SaveChanges();

            return tabCulturas;
        }
    }
}
