/*
 * Returns the UF origin or UF destination share for a year as a whole percentage such as 60, not
 * 0.60: 2016 gives 60/40, 2017 gives 40/60, 2018 gives 20/80, and any other year, including years
 * before 2016, gives 0/100. The two shares for any year add up to 100.
 */
namespace Jalritor.Impostos.UtilImpostos
{
    public static class GrupoPartilhaICMSHelper
    {
        public static decimal PercentualPartilhaDiferencialAliquota(int Ano, TipoGrupoPartilha Tipo)
        {
            decimal aliquotaRetorno = 0;
            switch (Ano)
            {
                case 2016:
                    // Any Tipo other than UF_Origem, including a value cast from an integer
                    // outside the enum, receives the destination share.
                    if (Tipo == TipoGrupoPartilha.UF_Origem)
                        aliquotaRetorno = 60;
                    else
                        aliquotaRetorno = 40;
                    break;
                case 2017:
                    if (Tipo == TipoGrupoPartilha.UF_Origem)
                        aliquotaRetorno = 40;
                    else
                        aliquotaRetorno = 60;
                    break;
                case 2018:
                    if (Tipo == TipoGrupoPartilha.UF_Origem)
                        aliquotaRetorno = 20;
                    else
                        aliquotaRetorno = 80;
                    break;
                default:
                    if (Tipo == TipoGrupoPartilha.UF_Origem)
                        aliquotaRetorno = 0;
                    else
                        aliquotaRetorno = 100;
                    break;
            }
            return aliquotaRetorno;
        }

        public enum TipoGrupoPartilha
        {
            UF_Origem,

            UF_Destino
        }
    }
    
}
