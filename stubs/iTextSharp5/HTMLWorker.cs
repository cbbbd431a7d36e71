// Stand-in for iTextSharp 5's HTMLWorker, which the served LGPL port of iTextSharp holds only as
// HtmlWorker, with another dictionary type and without the members a subclass uses to handle a tag
// of its own (UpdateChain, ProcessImage, document, currentParagraph). This class gives those on
// top of the port's HtmlWorker, which still parses the HTML.
using System.Collections.Generic;
using System.Reflection;
using System.util;

namespace iTextSharp.text.html.simpleparser
{
    public class HTMLWorker : HtmlWorker
    {
        private static readonly FieldInfo campoPropriedades = typeof(HtmlWorker).GetField("_cprops", BindingFlags.Instance | BindingFlags.NonPublic);
        private static readonly FieldInfo campoParagrafo = typeof(HtmlWorker).GetField("_currentParagraph", BindingFlags.Instance | BindingFlags.NonPublic);

        public HTMLWorker(IDocListener document) : base(document)
        {
        }

        protected IDocListener document
        {
            get { return Document; }
        }

        /// <summary>
        /// The paragraph the parser is filling, the same one the port's parser writes into.
        /// </summary>
        protected Paragraph currentParagraph
        {
            get { return (Paragraph)campoParagrafo.GetValue(this); }
            set { campoParagrafo.SetValue(this, value); }
        }

        public override void StartElement(string tag, INullValueDictionary<string, string> h)
        {
            StartElement(tag, h as IDictionary<string, string> ?? Copia(h));
        }

        public virtual void StartElement(string tag, IDictionary<string, string> h)
        {
            base.StartElement(tag, Copia(h));
        }

        /// <summary>
        /// Opens the tag's style scope: its attributes apply to what follows until UpdateChain(tag).
        /// </summary>
        protected void UpdateChain(string tag, IDictionary<string, string> h)
        {
            ((ChainedProperties)campoPropriedades.GetValue(this)).AddToChain(tag, Copia(h));
        }

        protected void UpdateChain(string tag)
        {
            ((ChainedProperties)campoPropriedades.GetValue(this)).RemoveChain(tag);
        }

        /// <summary>
        /// Places the image inline in the current paragraph, opening one when there is none.
        /// </summary>
        protected void ProcessImage(Image img, IDictionary<string, string> h)
        {
            if (currentParagraph == null)
                currentParagraph = new Paragraph();
            currentParagraph.Add(new Chunk(img, 0, 0, true));
        }

        private static NullValueDictionary<string, string> Copia(IEnumerable<KeyValuePair<string, string>> h)
        {
            var copia = new NullValueDictionary<string, string>();
            if (h != null)
                foreach (var par in h) copia[par.Key] = par.Value;
            return copia;
        }
    }
}
