/*
 * Describes an attribute a category accepts: its raw type string, whether it takes several values,
 * its obligation flags, whether it is hidden or allows variations, and the lists of allowed values
 * and units. TipoAtributo turns the raw Tipo string into the TipoAtributo enum.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class CategoriaAtributosRetorno
    {
        public string Cod { get; set; }
        public string Descricao { get; set; }
        public string Tipo { get; set; }
        public bool MultiValor { get; set; }

        public TipoObrigatoriedade TipoObrigatoriedade { get; set; }
        public bool Ocultar { get; set; }
        public bool PermiteVariacoes { get; set; }
        public List<CategoriaAtributosListaValor> Valores { get; set; }
        public List<CategoriaAtributosListaValor> UnidadesPermitidas { get; set; }
        /// <summary>
        /// Derived on each read from Tipo: "number_unit" gives Texto_Unidade, "boolean" gives
        /// Booleano and "list" gives Lista, while "string", "number", any other text and null all
        /// give Texto, so a numeric attribute is handled as free text.
        /// </summary>
        public TipoAtributo TipoAtributo
        {
            get
            {
                switch (Tipo)
                {
                    case "string":
                    case "number":
                        return TipoAtributo.Texto;
                    case "number_unit":
                        return TipoAtributo.Texto_Unidade;
                    case "boolean":
                        return TipoAtributo.Booleano;
                    case "list":
                        return TipoAtributo.Lista;
                    default:
                        return TipoAtributo.Texto;
                }
            }
        }

        public CategoriaAtributosRetorno()
        {

        }
    }
}
