/*
 * Pairs CodServicos with IDServicosAdicionais and SiglaServicosAdicionais, all three held as
 * strings.
 */
namespace Jalritor.Integracoes.Sigep.Entidades
{
    public class ServicoXServicosAdicionais
    {
        public string CodServicos { get; set; }
        public string IDServicosAdicionais { get; set; }
        public string SiglaServicosAdicionais { get; set; }

    }
}
