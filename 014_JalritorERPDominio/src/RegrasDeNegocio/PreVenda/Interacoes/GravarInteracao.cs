using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes
{
    /// <summary>
    /// Records a note (interaction) on a pre-sale: who, when, the pre-sale's status and the text.
    /// </summary>
    public class GravarInteracao
    {
        private DataBaseEntities db;

        public GravarInteracao(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Adds the note to the context; with persisteEntidade false it stays pending until the
        /// caller saves.
        /// </summary>
        public TAB_PreVendaInteracoes Gravar(MV_PreVendaInteracoes interacao, bool persisteEntidade)
        {
            TAB_PreVendaInteracoes tabPreVendaInteracao = new TAB_PreVendaInteracoes();

            try
            {
                tabPreVendaInteracao.CodPreVenda = interacao.CodPreVenda;
                tabPreVendaInteracao.CodUsuarios = interacao.CodUsuarios;
                tabPreVendaInteracao.Data = interacao.Data;
                tabPreVendaInteracao.Status = interacao.Status;
                tabPreVendaInteracao.Texto = interacao.Texto;

                tabPreVendaInteracao.Validar(Jalritor.Util.TipoDeValidacao.Salvar, db);

                db.TAB_PreVendaInteracoes.Add(tabPreVendaInteracao);

                if (persisteEntidade)
                    db.SaveChanges();

                return tabPreVendaInteracao;
            }
            catch (RegraDeNegocioException rdnEx)
            {
                throw new RegraDeNegocioException(rdnEx.Message, rdnEx);
            }
        }
    }
}
