// Stands in for the Office shared library (office.dll): the custom XML parts a workbook keeps,
// held in memory as XML text with their document element and attributes readable.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace Microsoft.Office.Core
{
    public class CustomXMLParts : IEnumerable
    {
        private readonly List<CustomXMLPart> _parts = new List<CustomXMLPart>();

        public object Parent { get; }

        public CustomXMLParts(object parent) { Parent = parent; }

        public int Count => _parts.Count;

        /// <summary>1-based index, or the part's Id.</summary>
        public CustomXMLPart this[object Index]
        {
            get
            {
                if (Index is string id)
                    return _parts.Find(p => p.Id == id) ?? throw new ArgumentException("No custom XML part with id " + id);
                return _parts[Convert.ToInt32(Index) - 1];
            }
        }

        /// <summary>SchemaCollection is a parameter array so that late-bound callers reach Add(XML) by reflection.</summary>
        public CustomXMLPart Add(string XML = "", params object[] SchemaCollection)
        {
            var part = new CustomXMLPart(this, XML);
            _parts.Add(part);
            return part;
        }

        public CustomXMLParts SelectByNamespace(string NamespaceURI)
        {
            var result = new CustomXMLParts(Parent);
            result._parts.AddRange(_parts.FindAll(p => p.NamespaceURI == NamespaceURI));
            return result;
        }

        internal void Remove(CustomXMLPart part) => _parts.Remove(part);

        public IEnumerator GetEnumerator() => _parts.ToArray().GetEnumerator();
    }

    public class CustomXMLPart
    {
        private readonly CustomXMLParts _owner;
        private readonly XmlDocument _doc = new XmlDocument();

        internal CustomXMLPart(CustomXMLParts owner, string xml)
        {
            _owner = owner;
            Id = "{" + Guid.NewGuid().ToString().ToUpperInvariant() + "}";
            if (!string.IsNullOrEmpty(xml)) _doc.LoadXml(xml);
        }

        public string Id { get; }
        public bool BuiltIn => false;
        public string XML => _doc.DocumentElement == null ? "" : _doc.OuterXml;
        public string NamespaceURI => _doc.DocumentElement?.NamespaceURI ?? "";
        public CustomXMLNode DocumentElement => _doc.DocumentElement == null ? null : new CustomXMLNode(_doc.DocumentElement);

        public bool Load(string FilePath) { _doc.Load(FilePath); return true; }
        public bool LoadXML(string XML) { _doc.LoadXml(XML); return true; }
        public void Delete() => _owner.Remove(this);

        public CustomXMLNode SelectSingleNode(string XPath)
        {
            var n = _doc.SelectSingleNode(XPath);
            return n == null ? null : new CustomXMLNode(n);
        }
    }

    /// <summary>Attributes(i), as late-bound callers reach it by reflection.</summary>
    public abstract class _CustomXMLNode
    {
        [System.Runtime.CompilerServices.IndexerName("Attributes")]
        public CustomXMLNode this[object Index] => ((CustomXMLNode)this).Attributes[Index];
    }

    public class CustomXMLNode : _CustomXMLNode
    {
        private readonly XmlNode _node;
        internal CustomXMLNode(XmlNode node) { _node = node; }

        public string BaseName => _node.LocalName;
        public string NamespaceURI => _node.NamespaceURI;
        public string Text { get => _node.InnerText; set => _node.InnerText = value; }
        public string NodeValue { get => _node.Value; set => _node.Value = value; }
        public string XML => _node.OuterXml;
        public string XPath => _node.Name;
        public CustomXMLNodes Attributes => new CustomXMLNodes(_node.Attributes == null ? new List<XmlNode>() : new List<XmlNode>(System.Linq.Enumerable.Cast<XmlNode>(_node.Attributes)));
        public CustomXMLNodes ChildNodes => new CustomXMLNodes(new List<XmlNode>(System.Linq.Enumerable.Cast<XmlNode>(_node.ChildNodes)));
    }

    public class CustomXMLNodes : IEnumerable
    {
        private readonly List<XmlNode> _nodes;
        internal CustomXMLNodes(List<XmlNode> nodes) { _nodes = nodes; }
        public int Count => _nodes.Count;
        /// <summary>1-based.</summary>
        public CustomXMLNode this[object Index] => new CustomXMLNode(_nodes[Convert.ToInt32(Index) - 1]);
        public IEnumerator GetEnumerator() { foreach (var n in _nodes) yield return new CustomXMLNode(n); }
    }
}
