/*
 * Wraps an ExpandoObject so its members can be set and read through dynamic member syntax, through
 * IDictionary<string, object>, and to and from XML. Every dictionary and dynamic operation is
 * passed on to the private expando field. WriteXml emits one child element per key, named after
 * the key, with a type attribute holding the value's full type name, or "nil" for null. ReadXml
 * walks those elements, resolves each type name and rebuilds the entries, recursing for nested
 * instances of this class. Reader and writer must agree on this element-per-key layout.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace AlneDex.Models
{
    [Serializable]
    public class SerializableExpandoObject : DynamicObject, IXmlSerializable, IDictionary<string, object>
    {
        #region fields

        private IDictionary<string, object> expando;
        /// <summary>
        /// This is the element name ReadXml expects around the top-level entries. Nested instances
        /// are instead read using their own key as the root name.
        /// </summary>
        private readonly string root = "SerializableExpandoObject";

        #endregion

        #region constructors

        public SerializableExpandoObject()
        {
            expando = new ExpandoObject();
        }

        #endregion

        #region DynamicObject

        public override bool TryGetMember(GetMemberBinder binder, out object result)
        {
            // A missing key falls through to DynamicObject's default, which returns false, so a
            // dynamic read of an unset member fails at run time rather than yielding null.
            if (expando.TryGetValue(binder.Name, out result))
            {
                return true;
            }

            return base.TryGetMember(binder, out result);
        }

        public override bool TrySetMember(SetMemberBinder binder, object value)
        {
            // Always succeeds, either adding the member or overwriting an existing one with the
            // same name.
            expando[binder.Name] = value;
            return true;
        }

        #endregion

        #region IXmlSerializable
        public XmlSchema GetSchema()
        {
            return null;
        }

        /// <summary>
        /// First tries Type.GetType, which finds types in mscorlib and the calling assembly or by
        /// assembly-qualified name. It then searches each assembly loaded in the current AppDomain
        /// and stops at the first match. Returns null when nothing matches.
        /// </summary>
        public static Type GetTypeFromName(string typeName)
        {
            Type t = Type.GetType(typeName, false);
            if (t != null)
            {
                return t;
            }
            else
            {
                foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                {
                    t = a.GetType(typeName, false);
                    if (t != null)
                        break;
                }
                return t;
            }
        }

        public void ReadXml(XmlReader reader)
        {
            readXml(reader, ref expando, root);
        }

        private void readXml(XmlReader reader, ref IDictionary<string, object> sExpando, string sRoot)
        {
            // Reads the start element named sRoot. If that element was self-closing there are no
            // entries and no end tag, so the method returns before looking for one.
            reader.MoveToContent();
            bool isEmpty = reader.IsEmptyElement;
            reader.ReadStartElement(sRoot);
            if (isEmpty)
            {
                return;
            }
            while (reader.MoveToContent() != XmlNodeType.EndElement)
            {
                Type type;
                string key = reader.Name;
                // The type attribute is read and the reader is moved back to the element, so each
                // branch below starts positioned on the entry's element.
                reader.MoveToAttribute("type");
                string typeName = reader.ReadContentAsString();
                reader.MoveToContent();
                // A "nil" entry stores null and skips the whole element, which matches what
                // writeXml emits for null values.
                if (typeName == "nil")
                {
                    sExpando[key] = null;
                    reader.Skip();
                    continue;
                }
                type = GetTypeFromName(typeName);
                // Values such as int, string or DateTime implement IConvertible and are parsed
                // from the element text. For example, <Qty type="System.Decimal">2.5</Qty> yields
                // the decimal 2.5.
                if (type.GetInterface("System.IConvertible") != null)
                {
                    sExpando[key] = reader.ReadElementContentAs(type, null);
                }
                //{ SerializableExpandoObject cannot be serialized using the XmlSerializer.}
                else if (type == typeof(SerializableExpandoObject))
                {
                    // A nested instance is read from a subtree whose root is the entry's own
                    // element. Afterwards the outer reader is advanced past that element, so the
                    // loop continues at the next sibling.
                    IDictionary<string, object> subExpando = new SerializableExpandoObject();
                    readXml(reader.ReadSubtree(), ref subExpando, key);
                    sExpando[key] = subExpando;
                    reader.Read();
                }
                else
                {
                    // Any other type is handed to an XmlSerializer constructed for the resolved
                    // type.
                    XmlSerializer xs = new XmlSerializer(type);
                    sExpando[key] = xs.Deserialize(reader);
                }
            }
            // Consumes the closing tag of sRoot after the last entry.
            reader.ReadEndElement();
        }

        public void WriteXml(XmlWriter writer)
        {
            // Writes only the entries. The surrounding element is written by whatever drives
            // IXmlSerializable, such as XmlSerializer.
            writeXml(writer, expando);
        }

        private void writeXml(XmlWriter writer, IDictionary<string, object> sExpando)
        {
            foreach (var key in sExpando.Keys)
            {
                object value = sExpando[key];
                Type type = null;
                if (value != null)
                {
                    type = value.GetType();
                }
                writer.WriteStartElement(key);
                if (value == null)
                {
                    // A null value has no type, so the marker "nil" is written in the type
                    // attribute and the element gets no content.
                    writer.WriteAttributeString("type", "nil");
                }
                else
                {
                    writer.WriteStartAttribute("type");
                    // FullName omits the assembly name, which is why reading falls back to
                    // searching the loaded assemblies.
                    writer.WriteString(type.FullName);
                    writer.WriteEndAttribute();
                    if (value is IConvertible)
                    {
                        // For example, key "Qty" with the int 3 produces <Qty
                        // type="System.Int32">3</Qty>.
                        writer.WriteValue(value);
                    }
                    else if (value.GetType() == typeof(SerializableExpandoObject))
                    {
                        // Nested entries become child elements of this key's element, with no
                        // extra wrapper element between them.
                        writeXml(writer, ((SerializableExpandoObject)value));
                    }
                    else
                    {
                        XmlSerializer xs = new XmlSerializer(value.GetType());
                        xs.Serialize(writer, value);
                    }
                }

                writer.WriteEndElement();
            }
        }

        #endregion

        #region IDictionary
        public void Add(string key, object value)
        {
            // Passes through to the ExpandoObject, which throws when the key is already present.
            // Use the indexer to overwrite an existing key instead.
            expando.Add(key, value);
        }

        public bool ContainsKey(string key)
        {
            return expando.ContainsKey(key);
        }

        public ICollection<string> Keys
        {
            get { return expando.Keys; }
        }

        public bool Remove(string key)
        {
            return expando.Remove(key);
        }

        public bool TryGetValue(string key, out object value)
        {
            return expando.TryGetValue(key, out value);
        }

        public ICollection<object> Values
        {
            get { return expando.Values; }
        }

        public object this[string key]
        {
            get { return expando[key]; }
            set { expando[key] = value; }
        }
        #endregion

        #region ICollection
        public void Add(KeyValuePair<string, object> item)
        {
            expando.Add(item);
        }

        public void Clear()
        {
            expando.Clear();
        }

        public bool Contains(KeyValuePair<string, object> item)
        {
            return expando.Contains(item);
        }

        public void CopyTo(KeyValuePair<string, object>[] array, int arrayIndex)
        {
            expando.CopyTo(array, arrayIndex);
        }

        public int Count
        {
            get { return expando.Count; }
        }

        public bool IsReadOnly
        {
            get { return expando.IsReadOnly; }
        }

        public bool Remove(KeyValuePair<string, object> item)
        {
            return expando.Remove(item);
        }

        #endregion

        #region IEnumerable
        public IEnumerator<KeyValuePair<string, object>> GetEnumerator()
        {
            return expando.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
        #endregion
    }

}
