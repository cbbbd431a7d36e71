namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    /// <summary>
    /// Discount kinds; the CNAB 240 writer fills an amount only for PontualidadeValor.
    /// </summary>
    public enum TiposDesconto
    {
        Indefinido,
        PontualidadeValor,              //Valor Fixo até a data informada | Código 1
        PontualidadePercentual,         //Percentual até a data informada
        AntecipacaoValorDiaCorrido,     //Antecipação por dia corrido
        AntecipacaoValorDiaUtil,        //Antecipação por dia útil
        AntecipacaoPercentualDia,       //Percentual relativo ao valor do título por dia de antecipação
    }
}
