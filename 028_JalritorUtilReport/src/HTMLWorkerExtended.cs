/*
 * Extends iTextSharp's HTMLWorker for the HTML-to-PDF path in GerarReport. It adds inline base64
 * images with optional sizing, a quebrapagina tag that starts a new page, and hr drawn as a line;
 * every other tag goes to the base parser. Any exception during tag handling is rethrown with the
 * tag name in its message.
 */
using Evvavex.Util;
using iTextSharp.text;
using iTextSharp.text.html.simpleparser;
using iTextSharp.text.pdf.draw;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Util.Report
{
    public class HTMLWorkerExtended : HTMLWorker
    {
        public HTMLWorkerExtended(IDocListener document) : base(document) { }

        public override void StartElement(String tag, IDictionary<String, String> h)
        {
            try
            {
                if (tag.Equals("img"))
                {
                    String src;
                    Image img;

                    String style;
                    h.TryGetValue("src", out src);

                    // For a data URI, everything after the first comma is decoded as base64; any
                    // other source is loaded through Image.GetInstance by path or URL.
                    if (src.StartsWith("data:image/"))
                    {
                        var base64Data = src.Substring(src.IndexOf(",") + 1);
                        var bytes = System.Convert.FromBase64String(base64Data);

                        img = Image.GetInstance(bytes);
                    }
                    else
                        img = Image.GetInstance(src);

                    if (h.TryGetValue("style", out style))
                    {
                        int altura = 0;
                        int largura = 0;

                        var lStyles = style.Split(';');

                        foreach (var item in lStyles)
                        {
                            // Sizes apply only when the style splits into exactly two ';' parts.
                            // "height:100px;width:200px" qualifies, but a trailing semicolon makes
                            // three parts, both stay 0 and no scaling happens.
                            if (item.Contains("height"))
                                altura = lStyles.Count() == 2 ? ConversorHelper.Int(TextoHelper.SomenteNumeros(item.Split(':')[1])) : 0;
                            if (item.Contains("width"))
                                largura = lStyles.Count() == 2 ? ConversorHelper.Int(TextoHelper.SomenteNumeros(item.Split(':')[1])) : 0;
                        }

                        if (altura > 0 && largura > 0)
                            img.ScaleToFit(largura, altura);
                    }

                    // UpdateChain wraps ProcessImage so the img attributes are on the base class's
                    // chain while the image is placed, and are removed afterwards.
                    UpdateChain(tag, h);
                    ProcessImage(img, h);
                    UpdateChain(tag);
                }
                else if (tag.Equals("quebrapagina"))
                    document.Add(Chunk.Nextpage);
                else if (tag.Equals("hr", StringComparison.OrdinalIgnoreCase))
                {
                    LineSeparator line = new LineSeparator();

                    // With no open paragraph, a new one is created and added to the document
                    // first, then the line chunk goes into it.
                    if (currentParagraph == null)
                    {
                        currentParagraph = new Paragraph();
                        document.Add(currentParagraph);
                    }

                    currentParagraph.Add(new Chunk(line));
                }
                else
                    base.StartElement(tag, h);
            }
            catch (Exception ex)
            {
                throw new Exception("Falha com a tag [" + tag + "]. Motivo: " + ex.Message);
            }
        }
    }
}
