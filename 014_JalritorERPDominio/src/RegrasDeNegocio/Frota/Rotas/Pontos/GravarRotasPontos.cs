using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos
{
    /// <summary>
    /// With persisteEntidade false the new stop is only added to the context, so the caller's own
    /// SaveChanges writes it together with other pending changes.
    /// </summary>
    public class GravarRotasPontos
    {
        //Necessário instanciar o Banco de Dados
        private DataBaseEntities _db;

        //Captura o Banco ou cria um novo
        public GravarRotasPontos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        //Gravando no Banco, recebendo os dados vindos da tela
        public frota_TAB_Rotas_Pontos Gravar(MV_RotasPontos rotasPontos, bool persisteEntidade = true)
        {
            try
            {
                //Preenchendo a entidade
                frota_TAB_Rotas_Pontos rotasPontosB = new frota_TAB_Rotas_Pontos();

                var tipoValidacao = TipoDeValidacao.Salvar;

                rotasPontosB.CodRotas = rotasPontos.CodRotas;
                // Only the route and city are copied. Cod and Sequencia from the input are
                // ignored.
                rotasPontosB.CodCidades = rotasPontos.CodCidades;

                //Validando a entidade antes de inserir no DB
                rotasPontosB.Validar(tipoValidacao, _db, rotasPontos.DescricaoCidades);

                //Adicionando a entidade ao banco
                _db.frota_TAB_Rotas_Pontos.Add(rotasPontosB);

                //Persistindo o registro
                if (persisteEntidade)
                    _db.SaveChanges();

                return rotasPontosB;
            }
            catch(RegraDeNegocioException ex)
            {
                // Only business-rule errors are rewrapped, with the original kept as the inner
                // exception. Any other exception passes through unchanged.
                throw new RegraDeNegocioException (ex.Message, ex);
            }
        }
    }
}
