/*
 * Tests the pre-posting list (PLP) XML built by Sigep.PreListagemPostagem.MontaXMLPLP. Lista gives
 * a complete list with one object, and each test changes one field to show a formatting rule, a
 * dimension case or a refusal. The returned string is loaded into an XmlDocument and read by paths
 * under correioslog. Refusals come as plain Exception, both for the declared-value range and for a
 * failed check of the built XML.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Jalritor.Integracoes.Sigep.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class SigepTests
    {
        /// <summary>
        /// The declared value is the only input. A value of 0 builds a valid list, while a value
        /// under the floor is refused.
        /// </summary>
        private static Sigep.Entidades.PreListagemPostagem Lista(decimal valorDeclarado)
        {
            return new Sigep.Entidades.PreListagemPostagem
            {
                NumeroCartaoPostagem = "67599079",
                NumeroContrato = "9912208555",
                NumeroDiretoria = 10,
                CodigoAdministrativo = "08082650",
                RazaoSocialEmpresa = "Loja Exemplo Ltda",
                EnderecoEmpresa = "Rua das Flores",
                NumeroEnderecoEmpresa = "100",
                BairroEmpresa = "Centro",
                CEPEmpresa = "01001-000",
                CidadeEmpresa = "São Paulo",
                UFEmpresa = "SP",
                EmailEmpresa = "vendas@loja.com.br;outro@loja.com.br",
                listObjetoPreListagemPostagem = new List<ObjetoPreListagemPostagem>
                {
                    new ObjetoPreListagemPostagem
                    {
                        // Peso is 500, the dimensions are 10 by 15 by 20, and AvisoRecebimento is
                        // true. The remaining fields fill in the sender and the recipient.
                        NumeroEtiqueta = "DL760000001BR", CodigoServicoPostagem = "04162", Cubagem = "0", Peso = 500,
                        DescricaoCliente = "Ana Souza", EmailCliente = "ana@exemplo.com", EnderecoCliente = "Av. Brasil",
                        ComplementoEnderecoCliente = "", NumeroEnderecoCliente = "20", BairroCliente = "Jardim", CidadeCliente = "Curitiba",
                        UFCliente = "PR", CEPCliente = "80000-000", NumeroNota = 1234, AvisoRecebimento = true, ValorDeclarado = valorDeclarado,
                        TipoObjeto = "2", AlturaObjeto = 10, LarguraObjeto = 15, ComprimentoObjeto = 20
                    }
                }
            };
        }

        [Fact]
        public void MontaXMLPLP_BuildsTheListAndPassesItsCheck()
        {
            var xml = new XmlDocument();
            xml.LoadXml(new Sigep.PreListagemPostagem().MontaXMLPLP(Lista(0), new List<ServicoXServicosAdicionais>()));

            // The card number 67599079 is left-padded with zeros to ten digits, giving 0067599079.
            Assert.Equal("0067599079", xml.SelectSingleNode("/correioslog/plp/cartao_postagem").InnerText);
            // Of the two sender emails separated by ";", only the first is written.
            Assert.Equal("vendas@loja.com.br", xml.SelectSingleNode("/correioslog/remetente/email_remetente").InnerText);
            // The postcode loses its dash: 01001-000 becomes 01001000.
            Assert.Equal("01001000", xml.SelectSingleNode("/correioslog/remetente/cep_remetente").InnerText);
            var objeto = xml.SelectSingleNode("/correioslog/objeto_postal");
            // TipoObjeto 2 is padded to three digits, giving 002.
            Assert.Equal("002", objeto.SelectSingleNode("dimensao_objeto/tipo_objeto").InnerText);
            var adicionais = objeto.SelectNodes("servico_adicional/codigo_servico_adicional");
            // The extra-services list is empty and AvisoRecebimento is set, yet the object carries
            // two codes, 25 and then 1.
            Assert.Equal(2, adicionais.Count);
            Assert.Equal("25", adicionais[0].InnerText);
            Assert.Equal("1", adicionais[1].InnerText);
        }

        [Fact]
        public void MontaXMLPLP_ACylinderSendsItsDiameter()
        {
            var lista = Lista(0);
            var objeto = lista.listObjetoPreListagemPostagem[0];
            objeto.TipoObjeto = "3";
            // A cylinder has no height or width, so both are zeroed and a diameter of 8 is given
            // instead.
            objeto.AlturaObjeto = objeto.LarguraObjeto = 0;
            objeto.DiametroObjeto = 8;
            var xml = new XmlDocument();
            xml.LoadXml(new Sigep.PreListagemPostagem().MontaXMLPLP(lista, new List<ServicoXServicosAdicionais>()));

            // The length of 20 is still sent beside the diameter.
            Assert.Equal("20", xml.SelectSingleNode("/correioslog/objeto_postal/dimensao_objeto/dimensao_comprimento").InnerText);
            Assert.Equal("8", xml.SelectSingleNode("/correioslog/objeto_postal/dimensao_objeto/dimensao_diametro").InnerText);
        }

        [Fact]
        public void MontaXMLPLP_NamesKeepTheirAmpersand()
        {
            var lista = Lista(0);
            lista.RazaoSocialEmpresa = "Silva & Filhos Ltda";
            var xml = new XmlDocument();
            xml.LoadXml(new Sigep.PreListagemPostagem().MontaXMLPLP(lista, new List<ServicoXServicosAdicionais>()));

            // InnerText unescapes once, so this equality shows the ampersand was escaped exactly
            // once, neither lost nor doubled.
            Assert.Equal("Silva & Filhos Ltda", xml.SelectSingleNode("/correioslog/remetente/nome_remetente").InnerText);
        }

        [Fact]
        public void MontaXMLPLP_DeclaredValueBelowTheFloor_IsRefused()
        {
            // A declared value of 10 is under the 18,50 floor. The other tests pass 0 and are
            // accepted, so zero is not held to the range.
            var ex = Assert.Throws<Exception>(() => new Sigep.PreListagemPostagem().MontaXMLPLP(Lista(10m), new List<ServicoXServicosAdicionais>()));

            Assert.Contains("entre R$ 18,50 e R$ 10.000,00", ex.Message);
        }

        [Fact]
        public void MontaXMLPLP_IncompletePostcode_FailsTheCheck()
        {
            var lista = Lista(0);
            // After the dash is dropped, this leaves seven digits, one short, and the check of the
            // built XML rejects it.
            lista.listObjetoPreListagemPostagem[0].CEPCliente = "8000-000";

            var ex = Assert.Throws<Exception>(() => new Sigep.PreListagemPostagem().MontaXMLPLP(lista, new List<ServicoXServicosAdicionais>()));

            Assert.StartsWith("Ocorreu um erro na validação do XML da PLP.", ex.Message);
        }
    }
}
