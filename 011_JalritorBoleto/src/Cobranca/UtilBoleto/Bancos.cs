namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    /// <summary>
    /// Bank numbers of the banks whose boleto is worked out here (EmissaoBoleto); the two Unicred
    /// numbers share one generator.
    /// </summary>
    public static class Bancos
    {
        public const int BancodoBrasil = 1;
        public const int Banrisul = 41;
        public const int UnicredRS = 91;
        public const int UnicredVR = 136;
        public const int Caixa = 104;
        public const int Itau = 341;
        public const int Sicredi = 748;
        public const int Bradesco = 237;
        public const int Sicoob = 756;
    }
}
