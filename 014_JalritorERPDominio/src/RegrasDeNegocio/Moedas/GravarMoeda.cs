/*
 * Inserts or updates a currency from its view model, following the same steps as the
 * document-message save. Edit chooses between a new entity and the stored one found by Cod.
 * Description and maximum bonus are copied, the entity validates itself, and it is then added or
 * marked modified.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas
{
    public class GravarMoeda
    {
        private DataBaseEntities db;

        public GravarMoeda(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public TAB_Moedas Gravar(MV_Moedas moedas, bool PersisteEntidade)
        {
            try
            {
                TAB_Moedas moeda = new TAB_Moedas();

                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                if (moedas.Edit)
                {
                    moeda = db.TAB_Moedas.Find(moedas.Cod);

                    if (moeda == null)
                        throw new RegraDeNegocioException("Cadastro da Moeda não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Alterar;
                }

                moeda.Descricao = moedas.Descricao;
                // A null maximum bonus is copied as is, which clears any stored value on update.
                moeda.BonificacaoMaxima = moedas.BonificacaoMaxima;

                moeda.Validar(TipoValidacao, db);

                if (moedas.Edit)
                    db.Entry(moeda).State = EntityState.Modified;
                else
                    db.TAB_Moedas.Add(moeda);

                // Passing false leaves the change pending in the context for a later SaveChanges
                // by whoever shares it.
                if (PersisteEntidade)
                    db.SaveChanges();

                return moeda;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
