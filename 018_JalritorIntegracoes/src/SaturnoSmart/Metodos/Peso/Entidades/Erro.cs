/*
 * Shape of a /peso error reply, whose peso field is text.
 */
namespace Jalritor.Integracoes.SaturnoSmart.Metodos.Peso.Entidades
{
    class Erro
    {
        public string peso { get; set; }        
    }
}
