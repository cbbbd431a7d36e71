/*
 * Four independent flags describing how an attribute is required; CategoriaAtributosRetorno holds
 * one of these in TipoObrigatoriedade.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class TipoObrigatoriedade
    {
        public bool ObrigatorioCondicional { get; set; }
        public bool NovoObrigatorio { get; set; }
        public bool Obrigatorio { get; set; }
        public bool ObrigatorioCatalogo { get; set; }
    }
}
