namespace Jalritor.Util.Forms.Balanca.Enumerados
{
    /// <summary>
    /// The serial-port settings of the scale that ComboBoxHelper.MontaComboOpcaoBalanca lists.
    /// </summary>
    public enum ConfiguracaoBalanca
    {
        BitsDados,
        BitsParada,
        Paridade,
        TaxaTransmissao,
        Fluxo
    }
}
