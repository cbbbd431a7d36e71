namespace Jalritor.Util.Forms
{
    /// <summary>
    /// What a field accepts as it is typed (ValidacoesHelper.ValidaCampo). Each DecimalN has the
    /// value N, the count of places allowed after the comma; Decimal is a money field, two places.
    /// </summary>
    public enum TipoDeCampo
    {
        Vazio = -1,
        Inteiro = -2,
        Decimal0 = 0,
        Decimal1 = 1,
        Decimal2 = 2,
        Decimal3 = 3,
        Decimal4 = 4,
        Decimal5 = 5,
        Decimal6 = 6,
        Decimal7 = 7,
        Decimal8 = 8,
        Decimal9 = 9,
        Decimal10 = 10,
        Decimal = Decimal2
    }
}
