using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// Fixed tables of the script language: type aliases, implicit numeric conversions, the
    /// keywords that are operators and the preprocessor directives.
    /// </summary>
    public static class Constants
    {
        public static Dictionary<string, Type> SystemTypes { get; } = new Dictionary<string, Type>
        {
            { "bool", typeof(bool) }, { "byte", typeof(byte) }, { "sbyte", typeof(sbyte) }, { "char", typeof(char) },
            { "short", typeof(short) }, { "ushort", typeof(ushort) }, { "int", typeof(int) }, { "uint", typeof(uint) },
            { "long", typeof(long) }, { "ulong", typeof(ulong) }, { "float", typeof(float) }, { "double", typeof(double) },
            { "decimal", typeof(decimal) }, { "string", typeof(string) }, { "object", typeof(object) }, { "void", typeof(void) }
        };

        /// <summary>
        /// For each numeric type, itself followed by the types it converts to implicitly, narrowest
        /// first, so the first shared entry of two lists is their common type.
        /// </summary>
        public static Dictionary<Type, Type[]> ImplicitConversionMap { get; } = new Dictionary<Type, Type[]>
        {
            { typeof(sbyte), new[] { typeof(sbyte), typeof(short), typeof(int), typeof(long), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(byte), new[] { typeof(byte), typeof(short), typeof(ushort), typeof(int), typeof(uint), typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(short), new[] { typeof(short), typeof(int), typeof(long), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(ushort), new[] { typeof(ushort), typeof(int), typeof(uint), typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(char), new[] { typeof(char), typeof(ushort), typeof(int), typeof(uint), typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(int), new[] { typeof(int), typeof(long), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(uint), new[] { typeof(uint), typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(long), new[] { typeof(long), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(ulong), new[] { typeof(ulong), typeof(float), typeof(double), typeof(decimal) } },
            { typeof(float), new[] { typeof(float), typeof(double) } },
            { typeof(double), new[] { typeof(double) } },
            { typeof(decimal), new[] { typeof(decimal) } }
        };

        /// <summary>
        /// Words the tokenizer emits as operators rather than identifiers.
        /// </summary>
        public static HashSet<string> OperatorTokens { get; } = new HashSet<string> { "new", "typeof", "nameof", "sizeof", "is", "as" };

        public static HashSet<string> PreProcessorDirectives { get; } = new HashSet<string> { "#define", "#undef", "#if", "#else", "#endif" };

        private static readonly PropertyInfo DebugViewProperty = typeof(Expression).GetProperty("DebugView", BindingFlags.Instance | BindingFlags.NonPublic);

        /// <summary>
        /// The framework's debug rendering of an expression tree, or its plain text where the
        /// framework has none.
        /// </summary>
        public static string GetDebugView(Expression expression)
        {
            if (expression == null)
            {
                throw new ArgumentNullException(nameof(expression));
            }
            return DebugViewProperty?.GetValue(expression) as string ?? expression.ToString();
        }

        /// <summary>
        /// Public static extension methods of that name, declared in the namespaces of
        /// Parser.Using, across the loaded assemblies.
        /// </summary>
        public static IEnumerable<MethodInfo> GetExtensionMethods(string methodName)
        {
            var namespaces = Parser.Using.NamespaceList;
            var result = new List<MethodInfo>();
            foreach (var assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try
                {
                    types = assembly.GetExportedTypes();
                }
                catch
                {
                    continue;
                }
                foreach (var type in types.Where(t => t.IsSealed && t.IsAbstract && !t.IsGenericType && t.Namespace != null && namespaces.ContainsKey(t.Namespace)))
                {
                    result.AddRange(type.GetMethods(BindingFlags.Public | BindingFlags.Static)
                        .Where(m => m.Name == methodName && m.IsDefined(typeof(ExtensionAttribute), false)));
                }
            }
            return result;
        }
    }
}
