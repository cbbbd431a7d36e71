/*
 * Bank parsers implement Carregar and read filters from one static property shared by all
 * subclasses. DefinirFiltros must run before Carregar, and the latest call applies to every
 * parser.
 */
using System.Collections.Generic;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public abstract class BancosBase
    {
        public abstract List<MV_Titulos> Carregar();

        protected static MV_FiltrosParametros FiltrosParamentros { get; private set; }

        public static void DefinirFiltros(MV_FiltrosParametros filtrosParametros) => FiltrosParamentros = filtrosParametros;
    }
}
