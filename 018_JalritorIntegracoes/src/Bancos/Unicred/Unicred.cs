/*
 * Entry point that Bancos uses for Unicred boletos. It supports only generation, passing each call
 * to a new Unicred Boleto with the same configuracao.
 */
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.Integracoes.Bancos.Unicred
{
    public class Unicred
    {
        public Entidades.Configuracao configuracao { get; private set; }

        public Unicred(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Boleto(this.configuracao).Gerar(boleto);
        }
    }
}
