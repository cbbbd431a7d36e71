/*
 * Finds XML nodes by name with a recursive depth-first search and validates an XmlDocument against
 * XSD schemas given as text. Each SchemaXSD pairs schema text with its namespace. A validation
 * failure is rethrown as a plain Exception naming the offending element when it is known.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.NFS_e.Helpers
{
    internal static class XMLHelper
    {
        internal static XmlNode FindNode(XmlNodeList list, string nodeName)
        {
            XmlNode node = null;

            if (list.Count > 0)
            {
                // Search runs in document order: a node is tested, then its whole subtree, before
                // its next sibling; null means no match.
                foreach (XmlNode n in list)
                {
                    if (n.Name.Equals(nodeName))
                        return n;

                    if (n.HasChildNodes)
                    {
                        node = FindNode(n.ChildNodes, nodeName);

                        if (node != null)
                            break;
                    }
                }
            }

            return node;
        }

        internal static void ValidarXML(XmlDocument xmlDoc, List<SchemaXSD> schemasXSD)
        {
            try
            {
                XmlReader _validaSchema;

                foreach (var schema in schemasXSD)
                {
                    _validaSchema = XmlReader.Create(new StringReader(schema.Xsd));
                    // An empty namespace becomes null, so the schema's own targetNamespace is
                    // used.
                    xmlDoc.Schemas.Add(schema.NameSpace == "" ? null : schema.NameSpace, _validaSchema);
                }
                // With no handler, the first schema error throws XmlSchemaValidationException.
                xmlDoc.Validate(null);
            }
            catch (XmlSchemaValidationException e)
            {
                string TagName = string.Empty;
                if (e.SourceObject != null)
                {
                    XmlNode node = (XmlNode)e.SourceObject;
                    TagName = node.LocalName; // dentro do erro pode existir o nome da Tag errada.
                }

                string msg = string.Empty;

                if (TagName == string.Empty)
                    msg = e.Message;
                else
                {
                    // The message is cut to the text after the first hyphen and the space that
                    // follows it.
                    msg = string.Format("A informação: [{0}] possui valor inválido. </br> {1}", TagName,
                                                            TextoHelper.Substring(e.Message, e.Message.IndexOf("-") + 2));
                }

                throw new Exception(msg);
            }
        }

        public class SchemaXSD
        {
            public string NameSpace { get; set; }
            public string Xsd { get; set; }
        }
    }
}
