/*
 * Loads one output criterion by key and returns its weight range and priority code, raising
 * RegraDeNegocioException when the key matches no row.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida
{
    public class PesquisarCriteriosSaida
    {
        private DataBaseEntities _db;
        public PesquisarCriteriosSaida(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Pesquisa Criterio de saida
        /// </summary>
        /// <param name="codAtividadesGruposMatrizCriterios"></param>
        /// <returns></returns>
        public MV_CriterioSaida Pesquisar(int codAtividadesGruposMatrizCriterios)
        {
            try
            {
                // Only the two range bounds and CodAtividadesPrioridades are projected; Cod,
                // CodAtividadesGruposMatriz and Prioridade keep their defaults in the returned
                // object. FirstOrDefault gives null when no row has this Cod.
                var criterioSaida = _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida
                    .Where(criterio => criterio.Cod == codAtividadesGruposMatrizCriterios)
                    .Select(criterio => new MV_CriterioSaida()
                    {
                        ValorInicialFaixaPeso = criterio.ValorInicialFaixaPeso,
                        ValorFinalFaixaPeso = criterio.ValorFinalFaixaPeso,
                        CodAtividadesPrioridades = criterio.CodAtividadesPrioridades
                    })
                    .FirstOrDefault();

                if (criterioSaida == null)
                    throw new RegraDeNegocioException("Critério de saida não encontrado.");

                return criterioSaida;
            }
            catch (RegraDeNegocioException e)
            {
                // The not-found exception thrown above is caught here and rethrown with the same
                // message, with the first as its inner exception.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
