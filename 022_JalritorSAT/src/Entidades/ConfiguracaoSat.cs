/*
 * Plain holder for SAT settings whose one computed value, the software house CNPJ, depends on the
 * chosen ModeloSat.
 */
namespace Jalritor.SAT.Entidades
{
    public class ConfiguracaoSat
    {
        public string AssinaturaAC { get; set; }

        public string NumeroCaixa { get; set; }

        public ModeloSat ModeloSat { get; set; }

        public string CodigoAtivacao { get; set; }


        public string VersaoLeiaute { get; set; }

        public string CnpjCliente { get; set; }

        /// <summary>
        /// This property is read-only. It returns one fixed 14-digit string when ModeloSat is
        /// Emulador and a different fixed string for any other model.
        /// </summary>
        public string CnpjSoftwareHouse
        {
            get
            {
                if (ModeloSat == ModeloSat.Emulador)
                {
                    return "11111111111111";
                }

                return "00000000000000";
            }
        }
    }
}
