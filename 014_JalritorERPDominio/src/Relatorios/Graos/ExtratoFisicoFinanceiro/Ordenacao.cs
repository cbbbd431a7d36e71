
/*
 * Internal sort ranks for statement entries: Outros is 0 and the rest take 1 to 8 implicitly, so
 * inserting a member shifts every later value.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro
{
    /// <summary>
    /// Enumerador de Ordenação
    /// </summary>
    internal enum Ordenacao
    {
        Outros = 0,
        Contrato,
        ContratoAfixar,
        BaixaContrato,
        BaixaContratoAfixar,
        NotaContratoEntrega,
        NotaContratoFixar,
        NotaFixacao,
        BaixaTitulo

    }


}
