/*
 * Controls how Json.NET writes and reads type names. Names are written as the bare class name with
 * no assembly.
 */
using Newtonsoft.Json.Serialization;
using System;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data {
    public class ElementSerializer : ISerializationBinder {
        public ElementSerializer(Type typeFormat) {
            TypeFormat = typeFormat;
        }
        public void BindToName(Type serializedType, out string assemblyName, out string typeName) {
            assemblyName = null;
            typeName = serializedType.Name;
        }
        /// <summary>
        /// Both names are ignored. Every type name read back resolves to the single type given to
        /// the constructor.
        /// </summary>
        public Type BindToType(string assemblyName, string typeName) {
            return TypeFormat;
        }
        public Type TypeFormat { get; private set; }
    }
}
