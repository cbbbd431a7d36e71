/*
 * Builds the cancellation CFe XML for an access key. It fills the identification fields from the
 * configuration and leaves the emitter, recipient and total elements empty. It then serializes
 * with the default namespace, writes the document to a string and flattens it for the device.
 */
using Evvavex.Util;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Schemas.CFeCancelamento;
using System.IO;
using System.Xml;

namespace Jalritor.SAT.XML
{
    internal class XmlCfeCancelamento
    {


        public string GerarXml(string chaveAcessoCfe, ConfiguracaoSat configuracaoSat)
        {
            CFeCanc cfe = new CFeCanc();
            cancInfCFe info = new cancInfCFe();
            cfe.infCFe = info;
            info.chCanc = chaveAcessoCfe;
            cancInfCFeIde ide = new cancInfCFeIde();
            info.ide = ide;
            ide.CNPJ = configuracaoSat.CnpjSoftwareHouse;
            ide.signAC = configuracaoSat.AssinaturaAC;
            ide.numeroCaixa = configuracaoSat.NumeroCaixa;
            cancInfCFeEmit emit = new cancInfCFeEmit();
            info.emit = emit;
            cancInfCFeDest dest = new cancInfCFeDest();
            info.dest = dest;
            cancInfCFeTotal total = new cancInfCFeTotal();
            info.total = total;
            var document = Serializacao.Serializar<CFeCanc>(cfe);
            StringWriter sw = new StringWriter();
            XmlWriter xw = XmlWriter.Create(sw);
            document.WriteTo(xw);
            xw.Flush();
            string xml = sw.GetStringBuilder().ToString();

            // Removing every space also joins the attribute onto the element name, so the second
            // Replace puts the space back before chCanc. Any space inside a value, such as in
            // signAC, is removed as well.
            return Util.AjustarCamposXML(xml).Replace(" ", "").Replace("infCFechCanc", "infCFe chCanc");
        }

    }
}
