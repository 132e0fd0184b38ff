/*
 * Maps namespace names to the assembly each is taken to come from. The map is seeded with five
 * default namespaces on construction and again after Clear. A name can be added from a
 * comma-separated list, where its assembly is looked up by partial name. It can also be paired
 * with a given assembly, or with the first loaded assembly whose full name starts with a given
 * prefix. ToString joins the keys back into a comma-separated list.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Text;

namespace Sage.Lambda.Internal
{
    public class Using
    {
        public Dictionary<string, Assembly> NamespaceList = new Dictionary<string, Assembly>();

        public Using()
        {
            Add("System,System.Collections.Generic,System.IO,System.Linq,System.Text");
        }

        public void Add(string namespaceName)
        {
            if (string.IsNullOrEmpty(namespaceName))
                throw new ArgumentNullException(nameof(namespaceName));

            string[] namespaces = namespaceName.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string namesp in namespaces)
            {
                string ns = namesp.Trim();
                // Names already present are skipped here, while the other overloads overwrite
                // them.
                if (!string.IsNullOrEmpty(ns) && !NamespaceList.ContainsKey(ns))
                {
                    Assembly assembly = null;
                    try
                    {
                        assembly = Assembly.LoadWithPartialName(ns);
                    }
                    catch
                    {
                        // do nothing...
                    }
                    // If the load throws, null is stored, so the name still counts as present with
                    // no assembly.
                    NamespaceList.Add(ns, assembly);
                }
            }
        }

        public void Add(string namespaceName, Assembly assembly)
        {
            if (assembly == null)
                throw new ArgumentNullException(nameof(assembly));

            if (!NamespaceList.ContainsKey(namespaceName))
                NamespaceList.Add(namespaceName, assembly);
            else
                NamespaceList[namespaceName] = assembly;
        }

        public void Add(string namespaceName, string assemblyName)
        {
            foreach (Assembly item in AppDomain.CurrentDomain.GetAssemblies())
            {
                // The prefix match ignores case, and the first match in the domain's assembly
                // order wins.
                if (item.FullName.StartsWith(assemblyName, StringComparison.CurrentCultureIgnoreCase))
                {
                    if (!NamespaceList.ContainsKey(namespaceName))
                        NamespaceList.Add(namespaceName, item);
                    else
                        NamespaceList[namespaceName] = item;
                    return;
                }
            }
            // This is reached only when no loaded assembly matched, and the map is left unchanged.
            throw new ApplicationException($"Unable to locate assembly '{assemblyName}'.");
        }

        public void Clear()
        {
             NamespaceList.Clear();
            Add("System,System.Collections.Generic,System.IO,System.Linq,System.Text");
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (string item in NamespaceList.Keys)
            {
                // A comma goes before every key but the first, so keys A and B give "A,B".
                sb.Append(sb.Length > 0 ? "," + item : item);
            }
            // An empty map falls back to object.ToString, the type's name.
            return sb.Length > 0 ? sb.ToString() : base.ToString();
        }

    }
}
