using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos
{
    public class ExcluirRotasPontos
    {
        //Necessário instanciar o Banco de Dados
        private DataBaseEntities _db;

        //Captura o Banco ou cria um novo
        public ExcluirRotasPontos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        //Executando a exclusão do Ponto da Rota
        public void Excluir(int cod, string cidade)
        {
            frota_TAB_Rotas_Pontos rotasPontos = _db.frota_TAB_Rotas_Pontos.Find(cod);

            // Find returns a stop already tracked by this context without a query. Null means no
            // stop exists with that key.
            if (rotasPontos == null)
                throw new RegraDeNegocioException("Ponto da rota não encontrado.");

            //Validando a entidade antes de excluir do DB
            rotasPontos.Validar(Util.TipoDeValidacao.Excluir, _db, cidade);

            //Removendo no DB
            _db.frota_TAB_Rotas_Pontos.Remove(rotasPontos);
            // Validar runs before Remove, so a rejected delete leaves the context untouched. Other
            // stops keep their sequence numbers.
            _db.SaveChanges();
        }
    }
}
