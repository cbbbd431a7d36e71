namespace Jalritor.Util.NFe
{
    /// <summary>
    /// Yearly split of the state tax rate difference between origin and destination state; the two
    /// percentages for a year always sum to 100.
    /// </summary>
    public static class GrupoPartilhaICMSHelper
    {
        /// <summary>
        /// Retorna o percentual de partilha do diferencial de alíquota entre UF de origem e UF de destino conforme o ano.
        /// </summary>
        /// <returns>Percentual da partilha para o tipo informado</returns>
        public static decimal PercentualPartilhaDiferencialAliquota(int Ano, TipoGrupoPartilha Tipo)
        {
            decimal valorPercentual = 0;

            // Only 2016 to 2018 have explicit splits; any other year, earlier ones included, falls
            // to the default of 0 for origin and 100 for destination.
            switch (Ano)
            {
                case 2016:
                    if (Tipo == TipoGrupoPartilha.UF_Origem) valorPercentual = 60;
                    else valorPercentual = 40;
                    break;
                case 2017:
                    if (Tipo == TipoGrupoPartilha.UF_Origem) valorPercentual = 40;
                    else valorPercentual = 60;
                    break;
                case 2018:
                    if (Tipo == TipoGrupoPartilha.UF_Origem) valorPercentual = 20;
                    else valorPercentual = 80;
                    break;
                default:
                    if (Tipo == TipoGrupoPartilha.UF_Origem) valorPercentual = 0;
                    else valorPercentual = 100;                    
                    break;
            }

            return valorPercentual;
        }

        /// <summary>
        /// Any value other than UF_Origem is treated as destination.
        /// </summary>
        public enum TipoGrupoPartilha
        {
            UF_Origem = 0,
            UF_Destino = 1
        }
    }
}
