using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida
{
    public class ValidaCriteriosSaida
    {
        private DataBaseEntities _db;
        public ValidaCriteriosSaida(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Passes only when the summed widths of the matrix's output ranges equal the total input
        /// weight. A matrix with no ranges and a total of 0 also passes.
        /// </summary>
        public void VerificaExistenciaIntervalosNaoCadastrados(int codAtividadesGruposMatriz)
        {
            //BUSCA PESO TOTAL DE CRITÉRIOS (ENTRADA)
            var pesoTotal = new ConsultarEscalas(_db).RetornarPesoTotal(codAtividadesGruposMatriz);

            //SOMA QUANTIDADE DE INTERVALOS (SAÍDA) PESQUISADOS
            var criterios = _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.AsNoTracking()
                .Where(criterio => criterio.CodAtividadesGruposMatriz == codAtividadesGruposMatriz)
                .Select(x => x == null ? 0 : (x.ValorFinalFaixaPeso - (x.ValorInicialFaixaPeso == 0 ? 1 : x.ValorInicialFaixaPeso)) + 1) //Soma 1 pois no intervalo 0 a 1 o sistema calcula como 1, certo é 2
                .DefaultIfEmpty().Sum();

            // A range that starts at 0 counts as if it started at 1. Ranges 0–4 and 5–10 give 4 +
            // 6 = 10, which matches a total weight of 10.
            if (criterios < pesoTotal)
            {
                throw new RegraDeNegocioException("Há intervalos de critérios de saída ainda não especificados.");
            }
            //APESAR DE ESTA VALIDAÇÃO POSSIVELMENTE NÃO SER NECESSÁRIA, FOI ADICIONADA PARA MANTER CONDIZENTE A REGRA
            if (criterios > pesoTotal)
            {
                throw new RegraDeNegocioException("O intervalo dos critérios de saída excede a faixa de peso disponível.");
            }
        }
    }
}
