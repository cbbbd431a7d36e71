/*
 * Carries one diagnosis line of an agronomic prescription: integration codes, amounts and label
 * texts. The only logic is in Quantidade, whose getter scales the stored amount by a packaging
 * factor chosen from the last three properties.
 */
namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    public class ReceitaDiagnosticos
    {
        /// <summary>
        /// Holds the amount exactly as set; reads return a scaled value, so a read need not equal
        /// the last write.
        /// </summary>
        private decimal _quantidade;

        public int CodReceitaAgronomica { get; set; }

        public int CodigoIntegracaoProduto { get; set; }

        public string CodigoIntegracaoCultura { get; set; }

        public string CodigoIntegracaoDiagnostico { get; set; }

        public string CodigoIntegracaoUnidadeEmbalagem { get; set; }

        public string CodigoIntegracaoUnidadeAreaTratar { get; set; }

        public string CodigoIntegracaoUnidadeDosagem { get; set; }

        public int CodigoIntegracaoTipoAplicacao { get; set; }

        public decimal Quantidade
        {
            get
            {
                // If NaoConverterQuantidadeEmbalagem is 0 and ConversorUnidadeVolumeEmbalagem
                // exceeds 1, the amount is multiplied by the converter (2 × 5 gives 10). If the
                // flag is 1, or is any nonzero value while the converter exceeds 1, it is
                // multiplied by VolumeEmbalagem instead (2 × 20 gives 40; a VolumeEmbalagem of 0
                // gives 0). Otherwise the amount is returned unchanged.
                if (NaoConverterQuantidadeEmbalagem == 1 || ConversorUnidadeVolumeEmbalagem > 1)
                {
                    if (NaoConverterQuantidadeEmbalagem == 0 && ConversorUnidadeVolumeEmbalagem > 1)
                        return _quantidade * ConversorUnidadeVolumeEmbalagem;
                    else
                        return _quantidade * VolumeEmbalagem;
                }
                else
                    return _quantidade;
            }
            set
            {
                _quantidade = value;
            }
        }

        public decimal AreaTratar { get; set; }

        public decimal Dosagem { get; set; }

        public string IntervaloSeguranca { get; set; }

        public string Diagnostico { get; set; }

        public string EpocaAplicacao { get; set; }

        public string Precaucao { get; set; }

        public string Orientacao { get; set; }

        public string ModoAplicacao { get; set; }

        public string RegistroMAPA { get; set; }

        public byte NaoConverterQuantidadeEmbalagem { get; set; }

        public decimal ConversorUnidadeVolumeEmbalagem { get; set; }

        public decimal VolumeEmbalagem { get; set; }
    }
}
