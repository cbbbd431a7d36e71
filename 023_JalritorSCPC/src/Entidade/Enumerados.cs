// Types DadosConsultaSCPC names that were not shipped with it. Nothing in the program sets or
// reads them yet, so their members are unknown and none are declared.
namespace Jalritor.SCPC.Entidades
{
    public enum Ocorrencia
    {
    }

    public enum TipoAmbiente
    {
    }

    public enum OperacaoManutencao
    {
    }

    public enum OcorrenciaManutencao
    {
    }
}
