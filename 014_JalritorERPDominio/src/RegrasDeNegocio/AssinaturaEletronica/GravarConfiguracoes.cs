/*
 * Inserts or updates a signature configuration row from AssinaturaEletronicaConfiguracoes. For
 * Alterar, it loads the existing row by Cod and raises a business exception when the row is
 * absent; otherwise it starts from a new entity. Only CodEmpresas, Token and Descricao are copied
 * onto it. Validar then runs against the same context before the entity state is set and the
 * changes are saved. The saved entity is returned.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica
{
    public class GravarConfiguracoes
    {
        DataBaseEntities db;
        public GravarConfiguracoes(DataBaseEntities db = null)
        {
            if (db is null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public TAB_AssinaturasEletronicasConfiguracoes Gravar(AssinaturaEletronicaConfiguracoes assinaturasEletronicasConfiguracoes, TipoDeValidacao tipoDeValidacao)
        {
            try
            {
                TAB_AssinaturasEletronicasConfiguracoes tabAssinaturasEletronicasConfiguracoes = new TAB_AssinaturasEletronicasConfiguracoes();

                // Any validation type other than Alterar, such as Incluir, takes the insert path
                // with the new entity.
                if (tipoDeValidacao == TipoDeValidacao.Alterar)
                {
                    tabAssinaturasEletronicasConfiguracoes = db.TAB_AssinaturasEletronicasConfiguracoes.Find(assinaturasEletronicasConfiguracoes.Cod);

                    if (tabAssinaturasEletronicasConfiguracoes is null) { throw new RegraDeNegocioException("Cadastro de configuração não encontrado."); }
                }

                tabAssinaturasEletronicasConfiguracoes.CodEmpresas = assinaturasEletronicasConfiguracoes.CodEmpresas;
                tabAssinaturasEletronicasConfiguracoes.Token = assinaturasEletronicasConfiguracoes.Token;
                tabAssinaturasEletronicasConfiguracoes.Descricao = assinaturasEletronicasConfiguracoes.Descricao;

                tabAssinaturasEletronicasConfiguracoes.Validar(tipoDeValidacao, db);

                if (tipoDeValidacao == TipoDeValidacao.Alterar)
                {
                    // Marking the entity Modified flags all its properties for update, not only
                    // the three copied above.
                    db.Entry(tabAssinaturasEletronicasConfiguracoes).State = EntityState.Modified;
                }
                else
                {
                    db.Entry(tabAssinaturasEletronicasConfiguracoes).State = EntityState.Added;
                }

                db.SaveChanges();

                return tabAssinaturasEletronicasConfiguracoes;
            }
            catch (RegraDeNegocioException ex)
            {
                // The message is kept and the original exception becomes the inner one. Exceptions
                // of other types are not caught and pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
